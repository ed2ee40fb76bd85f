' Stands in for WixSharp.UI.GenericSetup, whose work is to drive Windows Installer, a host this
' machine lacks: it installs nothing. It opens the package file, goes through a few named steps
' raising its events through InUiThread, and writes each step to its log.
Imports System.IO
Imports System.Threading

Namespace WixSharp.UI

    Public Class GenericSetup
        Private ReadOnly msiFile As String
        Private ReadOnly enableLoging As Boolean

        Public Property InUiThread As Action(Of Action) = Sub(action) action()
        Public Event ActionStarted As EventHandler
        Public Event ProgressChanged As EventHandler
        Public Event SetupComplete As Action

        Public Property IsRunning As Boolean
        Public Property ErrorStatus As String
        Public Property LogFile As String
        Public Property CurrentActionName As String
        Public Property ProgressTotal As Integer = 100
        Public Property ProgressCurrentPosition As Integer

        Public ReadOnly Property LogFileCreated As Boolean
            Get
                Return File.Exists(LogFile)
            End Get
        End Property

        Public Sub New(msiFile As String, Optional enableLoging As Boolean = True)
            Me.msiFile = msiFile
            Me.enableLoging = enableLoging
            LogFile = Path.Combine(Path.GetTempPath(), Path.GetFileNameWithoutExtension(msiFile) & ".log")
        End Sub

        Public Overridable Sub StartInstall(Optional msiParams As String = Nothing)
            Start("Install", msiParams)
        End Sub

        Public Overridable Sub StartRepair(Optional msiParams As String = Nothing)
            Start("Repair", msiParams)
        End Sub

        Public Overridable Sub StartUninstall(Optional msiParams As String = Nothing)
            Start("Uninstall", msiParams)
        End Sub

        Private Sub Start(mode As String, msiParams As String)
            IsRunning = True
            ErrorStatus = Nothing
            Dim worker As New Thread(Sub() Run(mode, msiParams)) With {.IsBackground = True}
            worker.Start()
        End Sub

        Private Sub Run(mode As String, msiParams As String)
            ' The four action names, the 300 ms pause after each one and the even progress steps
            ' are fixed here, and msiParams is only written to the log; in WixSharp, action names
            ' and progress come from Windows Installer messages, and msiParams is passed to the
            ' installer.
            Dim steps = {"InstallValidate", "InstallFiles", "RegisterProduct", "InstallFinalize"}
            Log($"{mode} {msiFile} {msiParams}")
            Try
                File.ReadAllBytes(msiFile)
                For i = 0 To steps.Length - 1
                    CurrentActionName = steps(i)
                    Log(CurrentActionName)
                    InUiThread.Invoke(Sub() RaiseEvent ActionStarted(Me, EventArgs.Empty))
                    ProgressCurrentPosition = (i + 1) * ProgressTotal \ steps.Length
                    InUiThread.Invoke(Sub() RaiseEvent ProgressChanged(Me, EventArgs.Empty))
                    Thread.Sleep(300)
                Next
            Catch ex As Exception
                ErrorStatus = ex.Message
                Log(ErrorStatus)
            End Try
            IsRunning = False
            InUiThread.Invoke(Sub() RaiseEvent SetupComplete())
        End Sub

        Private Sub Log(line As String)
            If enableLoging Then File.AppendAllText(LogFile, line & Environment.NewLine)
        End Sub
    End Class
End Namespace
