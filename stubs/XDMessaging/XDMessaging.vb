' Stands in for the XDMessaging library, which no registry serves: a message sent to a channel is
' written as a file into the folder of the channel's name under the temp folder, where a listener
' on this machine (such as stubs/VALVIVEXBackup) picks it up.
Imports System.IO

Namespace XDMessaging

    Public Enum XDTransportMode
        HighPerformanceUI
    End Enum

    Public Class XDMessagingClient
        Public ReadOnly Property Broadcasters As New XDBroadcasters
    End Class

    Public Class XDBroadcasters
        Public Function GetBroadcasterForMode(mode As XDTransportMode) As XDBroadcaster
            Return New XDBroadcaster
        End Function
    End Class

    Public Class XDBroadcaster
        Public Sub SendToChannel(channelName As String, message As String)
            Dim channelFolder = Path.Combine(Path.GetTempPath(), channelName)
            Directory.CreateDirectory(channelFolder)
            ' Written under another name first, so a listener never reads half a message.
            Dim messageFile = Path.Combine(channelFolder, Guid.NewGuid().ToString("N"))
            File.WriteAllText(messageFile & ".tmp", message)
            File.Move(messageFile & ".tmp", messageFile & ".msg")
        End Sub
    End Class
End Namespace
