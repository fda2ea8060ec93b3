Option Strict On
Option Explicit On

Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' The application closes when its main form closes, the framework's default.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.MyReader.MainForm
        End Sub
    End Class
End Namespace
