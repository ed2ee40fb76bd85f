Imports WixSharp
Imports WixSharp.UI

Friend Class MyProductSetup
    Inherits GenericSetup

    Sub New(msiFile As String, Optional enableLoging As Boolean = True)
        MyBase.New(msiFile, enableLoging)
    End Sub
    ' Default method uses basic UI
    Public Overrides Sub StartInstall(Optional msiParams As String = Nothing)
        MyBase.StartInstall($"CUSTOM_UI=true {msiParams}")
    End Sub

    ' Default method uses basic UI
    Public Overrides Sub StartRepair(Optional msiParams As String = Nothing)
        MyBase.StartRepair($"CUSTOM_UI=true")
    End Sub

    ' Default method uses basic UI
    Public Overrides Sub StartUninstall(Optional msiParams As String = Nothing)
        MyBase.StartUninstall($"CUSTOM_UI=true")
    End Sub
End Class
