''' <summary>
''' Declares frm_Progress with an empty body that defines no fields, methods or behaviour.
''' </summary>
Public Class frm_Progress

End Class
