Option Strict On
Option Explicit On


Namespace My
    
    Partial Friend Class MyApplication
        
        Public Sub New()
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.FileTransfer.frmMain
        End Sub
    End Class
End Namespace
