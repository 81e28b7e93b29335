Namespace App.Core
''' <summary>
''' A registered application instance and the socket it is connected through.
''' </summary>
Friend Class AppDomainObject
    Friend Appname As String
    Friend Instancename As String
    Friend IsDead As Boolean
    Friend Sender As System.Net.Sockets.Socket
End Class
End Namespace
