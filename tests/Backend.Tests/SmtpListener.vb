Imports System.Buffers
Imports System.IO
Imports System.Threading
Imports MimeKit
Imports SmtpServer
Imports SmtpServer.Protocol
Imports SmtpServer.Storage

''' <summary>
''' The SMTP server on this machine that the tests' e-mail accounts point at (127.0.0.1:2525). It
''' keeps every mail it receives, read as a MimeMessage.
''' </summary>
Public Class SmtpListener
    Implements IDisposable

    ''' <summary>
    ''' A concurrent queue is used because the server's store adds to it while a test may be reading
    ''' it.
    ''' </summary>
    Public ReadOnly Property Received As New Concurrent.ConcurrentQueue(Of MimeMessage)
    Private ReadOnly server As SmtpServer.SmtpServer

    Public Sub New()
        Dim services As New SmtpServer.ComponentModel.ServiceProvider()
        ' The store holds this same queue, so every message the server saves shows up in Received.
        services.Add(New Store With {.Received = Received})
        server = New SmtpServer.SmtpServer(New SmtpServerOptionsBuilder().ServerName("localhost").Port(2525).Build(), services)
        ' The start task is not awaited, and the server keeps listening in the background until
        ' Dispose.
        server.StartAsync(CancellationToken.None)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Shutdown()
        ' Waiting on the shutdown task makes Dispose return only once the server has stopped.
        server.ShutdownTask.Wait()
    End Sub

    Private Class Store
        Inherits MessageStore
        Public Received As Concurrent.ConcurrentQueue(Of MimeMessage)

        Public Overrides Function SaveAsync(ByVal context As ISessionContext, ByVal transaction As IMessageTransaction, ByVal buffer As ReadOnlySequence(Of Byte), ByVal cancellationToken As CancellationToken) As Task(Of SmtpResponse)
            ' The whole message is copied out of the buffer and parsed, and Ok tells the sender it
            ' was accepted.
            Received.Enqueue(MimeMessage.Load(New MemoryStream(buffer.ToArray())))
            Return Task.FromResult(SmtpResponse.Ok)
        End Function
    End Class
End Class
