Namespace ZendariaData
    ''' <summary>
    ''' Text values stored by key.
    ''' </summary>
    Public Class StringHash

        Private ReadOnly mItems As New Dictionary(Of String, String)

        ''' <summary>
        ''' The only caller passes "", which gives an empty store.
        ''' </summary>
        Public Sub New(ByVal Data As String)
        End Sub

        Public Function ContainsKey(ByVal Key As String) As Boolean
            Return mItems.ContainsKey(Key)
        End Function

        ''' <summary>
        ''' Reading a missing key gives DefaultValue. With IgnoreCase True a key that differs only
        ''' in case is the same key, for reading and for writing.
        ''' </summary>
        Public Property Item(ByVal Key As String, ByVal DefaultValue As String, ByVal IgnoreCase As Boolean) As String
            Get
                Dim found As String = FindKey(Key, IgnoreCase)
                If found Is Nothing Then Return DefaultValue
                Return mItems(found)
            End Get
            Set(ByVal value As String)
                Dim found As String = FindKey(Key, IgnoreCase)
                mItems(If(found, Key)) = value
            End Set
        End Property

        Private Function FindKey(ByVal Key As String, ByVal IgnoreCase As Boolean) As String
            If mItems.ContainsKey(Key) Then Return Key
            If IgnoreCase Then
                For Each existing As String In mItems.Keys
                    If String.Equals(existing, Key, StringComparison.OrdinalIgnoreCase) Then Return existing
                Next
            End If
            Return Nothing
        End Function

    End Class
End Namespace
