''' <summary>
''' Shows the library's progress dialog, as a search shows it while it runs.
''' </summary>
Module Program

    Sub Main()
        Application.Run(New MultiSearch.frm_Progress())
    End Sub

End Module
