' Holds license attributes as module-wide fields and reads the stored license record through a
' single cache. IsLicensedEdition accepts the current LicenseType, LicenseLevel, UserLimit and
' DeviceLimit only when all four match one of four fixed combinations. Each GetRecord function
' splits the cached record on AppUtilities.Delimiter and returns one field by position.
Namespace LicenseState
Module LicenseInfo

    Friend Const TicksPerSecond As Integer = 10000000

    Private m_ConfigKey As Integer = 1620770325

    Friend LicenseType As String
    Friend LicenseLevel As String
    Friend UserLimit As Integer
    Friend DeviceLimit As Integer

    ''' <summary>
    ''' FallbackDate is what LicenseStore.ReadLastCheckDate returns whenever the stored check date
    ''' cannot be read or decrypted, or is earlier than 5 February 2012.
    ''' </summary>
    Friend FallbackDate As Date
    Friend ExpiryDate As Date

    Friend RetryCount As Integer = 0
    Friend CachedRecord As String = ""

    ''' <summary>
    ''' An empty cache counts as not yet read, so every call goes back to the store until a
    ''' non-empty record comes back. Once a record is cached, the store is not consulted again.
    ''' </summary>
    Friend Function GetStoredRecord() As String
        If Not (CachedRecord = "") Then
            Return CachedRecord
        End If
        CachedRecord = LicenseStorage.LicenseStore.ReadStoredRecord()
        Return CachedRecord
    End Function

    ''' <summary>
    ''' Writes straight to the store without touching CachedRecord, so GetStoredRecord keeps
    ''' returning any text it cached before this call.
    ''' </summary>
    Friend Sub SetStoredRecord(ByVal value As String)
        LicenseStorage.LicenseStore.SaveRecord(value)
    End Sub

    Friend Function IsLicensedEdition() As Boolean
        Dim sFileVer As String  'version in file

        If LicenseType = "" Then Return False
        If LicenseLevel = "" Then Return False
        sFileVer = LicenseType
        ' Select Case runs only the first Case whose text equals the type, so each type accepts
        ' exactly one level and one pair of limits. For example, UserLimit 1 with DeviceLimit 200
        ' passes only in the third branch.
        Select Case sFileVer
            Case ac.StringDecoder.Decode(ah.LocalizedText.GetText(22004))
                If LicenseLevel = ac.StringDecoder.Decode(ah.LocalizedText.GetText(22056)) Then
                    If UserLimit = 10000000 Then
                        If DeviceLimit = 10000000 Then
                            Return True
                        End If
                    End If
                End If
            Case ac.StringDecoder.Decode(ah.LocalizedText.GetText(22108))
                If LicenseLevel = ac.StringDecoder.Decode(ah.LocalizedText.GetText(22160)) Then
                    If UserLimit = 2000 Then
                        If DeviceLimit = 1000000 Then
                            Return True
                        End If
                    End If
                End If
            Case ah.LocalizedText.GetText(22252)
                If LicenseLevel = ah.LocalizedText.GetText(22262) Then
                    If UserLimit = 1 Then
                        If DeviceLimit = 200 Then
                            Return True
                        End If
                    End If
                End If
            Case ah.LocalizedText.GetText(22280)
                If LicenseLevel = ah.LocalizedText.GetText(22290) Then
                    If UserLimit = 10 Then
                        If DeviceLimit = 1000000 Then
                            Return True
                        End If
                    End If
                End If
        End Select

        Return False

    End Function

    ''' <summary>
    ''' The record needs at least five fields to count as valid. A record that splits into four
    ''' parts yields an empty string from every getter, and fields past the fifth are ignored; each
    ''' getter re-splits the cached text on every call.
    ''' </summary>
    Friend Function GetRecordProduct() As String
        If GetStoredRecord() = "" Then Return ""
        Dim sAry() As String
        sAry = Split(GetStoredRecord(), App.Core.AppUtilities.Delimiter, -1)
        If sAry.Length < 5 Then
            Return ""
        Else
            Return sAry(0)
        End If
    End Function

    Friend Function GetRecordEdition() As String
        If GetStoredRecord() = "" Then Return ""
        Dim sAry() As String
        sAry = Split(GetStoredRecord(), App.Core.AppUtilities.Delimiter, -1)
        If sAry.Length < 5 Then
            Return ""
        Else
            Return sAry(1)
        End If
    End Function

    Friend Function GetRecordKey() As String
        If GetStoredRecord() = "" Then Return ""
        Dim sAry() As String
        sAry = Split(GetStoredRecord(), App.Core.AppUtilities.Delimiter, -1)
        If sAry.Length < 5 Then
            Return ""
        Else
            Return sAry(2)
        End If
    End Function

    Friend Function GetRecordIssued() As String
        If GetStoredRecord() = "" Then Return ""
        Dim sAry() As String
        sAry = Split(GetStoredRecord(), App.Core.AppUtilities.Delimiter, -1)
        If sAry.Length < 5 Then
            Return ""
        Else
            Return sAry(3)
        End If
    End Function

    Friend Function GetRecordSignature() As String
        If GetStoredRecord() = "" Then Return ""
        Dim sAry() As String
        sAry = Split(GetStoredRecord(), App.Core.AppUtilities.Delimiter, -1)
        If sAry.Length < 5 Then
            Return ""
        Else
            Return sAry(4)
        End If
    End Function

End Module
End Namespace
