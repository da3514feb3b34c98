Public Class FrmProgressTests

    <Fact>
    Public Sub DialogOpensWithNoControlBoxShowingLoadingAndTheBar()
        Using dialog As New MultiSearch.frm_Progress()
            dialog.Show()
            Application.DoEvents()

            Assert.True(dialog.Visible)
            Assert.False(dialog.ControlBox)
            Dim label As Label = dialog.Controls.OfType(Of Label)().Single()
            Assert.True(label.Visible)
            Assert.Equal("Loading...", label.Text)
            Assert.True(dialog.Controls.OfType(Of ProgressBar)().Single().Visible)
        End Using
    End Sub

End Class
