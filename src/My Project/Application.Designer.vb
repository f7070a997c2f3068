Namespace My

    'Tells the Visual Basic application framework, which supplies Sub Main, to start Form1.
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Sync_Folders.Form1
        End Sub
    End Class
End Namespace
