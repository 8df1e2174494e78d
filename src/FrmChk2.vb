''' <summary>
''' On load, copies the first command-line argument, if any, into Form1.Get_ExeURLPath, starts
''' Form1.TmrUpdateStartDelay, then closes itself.
''' </summary>
Public Class FrmChk2

    Private Sub FrmChk2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If My.Application.CommandLineArgs.Count > 0 Then
            Form1.Get_ExeURLPath = My.Application.CommandLineArgs(0)
        End If

        Form1.TmrUpdateStartDelay.Start()
        Me.Close()
    End Sub
End Class
