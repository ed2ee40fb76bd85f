' Stands in for the FileDownloader library, which no registry serves: downloads one file over
' HTTP(S) in the background through System.Net.WebClient, trying again after a failed attempt.
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Net.Cache

Namespace FileDownloader

    ''' <summary>
    ''' DownloadFileAsync resets the attempt count, creates the destination's folder and starts the
    ''' first attempt. Each attempt uses a new WebClient that bypasses the cache. After a cancel or
    ''' an error, the partly written file is deleted. Finish clears the client and raises
    ''' DownloadFileCompleted. With the default MaxAttempts of 1, a single error ends as Failed.
    ''' </summary>
    Public Enum CompletedState
        Succeeded
        Canceled
        Failed
    End Enum

    Public Class DownloadFileCompletedArgs
        Inherits EventArgs

        Public ReadOnly Property State As CompletedState
        Public ReadOnly Property FileName As String

        Public Sub New(state As CompletedState, fileName As String)
            Me.State = state
            Me.FileName = fileName
        End Sub
    End Class

    Public Class DownloadFileProgressChangedArgs
        Inherits ProgressChangedEventArgs

        Public ReadOnly Property BytesReceived As Long
        Public ReadOnly Property TotalBytesToReceive As Long

        Public Sub New(progressPercentage As Integer, bytesReceived As Long, totalBytesToReceive As Long)
            MyBase.New(progressPercentage, Nothing)
            Me.BytesReceived = bytesReceived
            Me.TotalBytesToReceive = totalBytesToReceive
        End Sub
    End Class

    Public Class FileDownloader
        Public Property MaxAttempts As Integer = 1

        Public Event DownloadProgressChanged As EventHandler(Of DownloadFileProgressChangedArgs)
        Public Event DownloadFileCompleted As EventHandler(Of DownloadFileCompletedArgs)

        Private client As WebClient
        Private address As Uri
        Private destination As String
        Private attempt As Integer

        ''' <summary>
        ''' Returns at once. The events are raised on the caller's synchronization context, as
        ''' WebClient raises its own.
        ''' </summary>
        Public Sub DownloadFileAsync(address As Uri, fileName As String)
            Me.address = address
            destination = fileName
            attempt = 0
            Directory.CreateDirectory(Path.GetDirectoryName(fileName.Replace("\"c, Path.DirectorySeparatorChar)))
            StartAttempt()
        End Sub

        Public Sub CancelDownloadAsync()
            If client IsNot Nothing Then client.CancelAsync()
        End Sub

        Private Sub StartAttempt()
            attempt += 1
            client = New WebClient With {.CachePolicy = New RequestCachePolicy(RequestCacheLevel.NoCacheNoStore)}
            AddHandler client.DownloadProgressChanged, Sub(sender, e) RaiseEvent DownloadProgressChanged(Me, New DownloadFileProgressChangedArgs(e.ProgressPercentage, e.BytesReceived, e.TotalBytesToReceive))
            AddHandler client.DownloadFileCompleted, AddressOf AttemptCompleted
            client.DownloadFileAsync(address, destination)
        End Sub

        Private Sub AttemptCompleted(sender As Object, e As AsyncCompletedEventArgs)
            If e.Cancelled OrElse e.Error IsNot Nothing Then File.Delete(destination)
            If e.Cancelled Then
                Finish(CompletedState.Canceled)
            ElseIf e.Error Is Nothing Then
                Finish(CompletedState.Succeeded)
            ElseIf attempt < MaxAttempts Then
                StartAttempt()
            Else
                Finish(CompletedState.Failed)
            End If
        End Sub

        Private Sub Finish(state As CompletedState)
            client = Nothing
            RaiseEvent DownloadFileCompleted(Me, New DownloadFileCompletedArgs(state, destination))
        End Sub
    End Class
End Namespace
