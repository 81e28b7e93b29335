' Reads and writes encrypted values in numbered slots of a native store reached through
' x.NativeStore. Each public operation calls Startup, connects with m_ServerId and
' AppUtilities.Sequence, reads or writes one block, and disconnects. A block is a three-character
' length header followed by cipher text. Slot 2 holds the license record with a tick count
' appended, and slot 4 holds the last check date. m_Key and m_IV are shared by every encrypt and
' decrypt call here, and DecryptValue may replace them.
Namespace LicenseStorage
Partial Module LicenseStore

    Private m_Config As String = ac.StringDecoder.Decode(ah.LocalizedText.GetText(19394))
    Private m_Key As String = ac.StringDecoder.Decode(ah.LocalizedText.GetText(19486))  'symmetric default key
    Private m_IV As String = ac.StringDecoder.Decode(ah.LocalizedText.GetText(19538))  'symmetric default IV

    Private m_Values(4) As String
    Private m_ServerId As Integer = CInt(ac.StringDecoder.Decode(ah.LocalizedText.GetText(19630)))
    Private m_Text As String = ""

    ''' <summary>
    ''' A failure before a connection exists returns the fixed text 19682 or 19696 rather than an
    ''' empty string, while an exception returns empty. The handle is released in Finally only when
    ''' Connect produced a positive value.
    ''' </summary>
    Friend Function ReadValue(ByVal slot As Byte) As String
        Dim handle As Integer
        Dim iRet As Integer
        Try
            iRet = x.NativeStore.Startup()
            If iRet <= 0 Then
                Return ah.LocalizedText.GetText(19682)
            End If
            iRet = x.NativeStore.Connect(1, m_ServerId, App.Core.AppUtilities.Sequence)
            If iRet < 0 Then
                Return ah.LocalizedText.GetText(19696)
            End If
            handle = iRet
            Return ReadSlotValue(slot, handle)
        Catch ex As Exception
            Return ""
        Finally
            Try
                If handle > 0 Then
                    x.NativeStore.Disconnect(handle)
                End If
            Catch ex1 As Exception

            End Try
        End Try
    End Function

    Friend Function ReadSlotValue(ByVal slot As Byte, ByVal handle As Integer) As String
        Dim sRecv As String

        sRecv = ReadBlockValue(slot, handle)
        Return sRecv
    End Function

    Private Function ReadBlockValue(ByVal slot As Byte, ByVal handle As Integer) As String
        Dim sRecvBlock As String
        Dim iLng As Integer

        Try
            ' The buffer is pre-sized to 512 characters for ReadBlock to fill. The first three
            ' characters are the length header, and the value follows at index 3.
            sRecvBlock = New String(Chr(0), 512)  '資料長度為 512
            iLng = x.NativeStore.ReadBlock(handle, slot, sRecvBlock)
            If iLng < 0 Then
                Return ""
            End If

            If sRecvBlock Is Nothing Then
                Return ""
            End If

            Dim sLng As String
            sLng = sRecvBlock.Substring(0, 3)
            If sLng = ah.LocalizedText.GetText(19710) Then
                Return ""
            End If

            ' A header that cannot be converted to an integer ends the whole application through
            ' End instead of returning.
            Try
                sLng = CInt(ah.LocalizedText.GetText(19720) & sLng).ToString
            Catch ex1 As Exception
                End
            End Try

            ' A zero length means an empty slot. A length larger than the 509 characters after the
            ' header makes Substring throw, which is logged and turned into an empty result.
            If CDbl(sLng) = 0 Then
                Return ""
            End If
            Dim sRes As String
            sRes = sRecvBlock.Substring(3, CInt(sLng))
            Return sRes
        Catch ex As Exception
            t.ErrorLogger.LogError(ex, ac.StringDecoder.Decode(ah.LocalizedText.GetText(19728)))
            Return ""
        End Try

    End Function

    Friend Function LoadStoredId() As String

        Dim sRecv As String

        sRecv = ReadStoredId()
        Return sRecv

    End Function

    ''' <summary>
    ''' Tries up to three key and IV pairs in turn: the current pair, then a pair whose key ends in
    ''' the hexadecimal Sequence, then a third fixed pair. Whichever pair was tried last stays in
    ''' m_Key and m_IV, so later Encrypt and Decrypt calls in this module use it. If all three fail,
    ''' the fixed text 20876 is returned.
    ''' </summary>
    Private Function DecryptValue(ByVal cipherText As String) As String

        Dim sRes As String = ""
        Try
            sRes = ae.CryptoHelper.Decrypt(cipherText, m_Key, m_IV)
        Catch ex As Exception
            Try
                m_Key = ac.StringDecoder.Decode(ah.LocalizedText.GetText(20480)) & Hex(App.Core.AppUtilities.Sequence)
                m_IV = ac.StringDecoder.Decode(ah.LocalizedText.GetText(20572))
                sRes = ae.CryptoHelper.Decrypt(cipherText, m_Key, m_IV)
            Catch ex1 As Exception
                t.ErrorLogger.LogError(ex1, ah.LocalizedText.GetText(20664) & ex1.Message)
                Try
                    m_Key = ac.StringDecoder.Decode(ah.LocalizedText.GetText(20698))
                    m_IV = ac.StringDecoder.Decode(ah.LocalizedText.GetText(20750))
                    sRes = ae.CryptoHelper.Decrypt(cipherText, m_Key, m_IV)
                Catch ex2 As Exception '錯誤
                    t.ErrorLogger.LogError(ex2, ah.LocalizedText.GetText(20842) & ex1.Message)
                    Return ah.LocalizedText.GetText(20876)
                End Try
            End Try
        End Try
        Return sRes
    End Function

    Friend Function LoadStoredToken() As String

        Dim sRecv As String

        sRecv = ReadStoredToken()
        Return sRecv

    End Function

    ''' <summary>
    ''' Reads slot 4 and returns FallbackDate when Startup or Connect fails or the header does not
    ''' parse. It also does so when decryption gives empty text or anything but 14 characters, or
    ''' when the parsed date is before 5 February 2012. Unlike the other methods, a Startup result
    ''' of 0 is accepted here.
    ''' </summary>
    Friend Function ReadLastCheckDate() As Date
        '讀取 server 端的 datetime

        Dim dbErrDate As Date = LicenseState.LicenseInfo.FallbackDate
        Dim handle As Integer
        Dim dw As Integer
        Dim iRet As Integer
        Dim sRecvResult As String
        Dim sRecvBlock As String

        Dim sRet As String

        Try
            iRet = x.NativeStore.Startup()
            If iRet < 0 Then
                Return dbErrDate
            End If

            iRet = x.NativeStore.Connect(1, m_ServerId, App.Core.AppUtilities.Sequence)

            If iRet < 0 Then
                Return dbErrDate
            End If

            handle = iRet
            dw = 4
            sRecvBlock = New String(Chr(0), 512)
            iRet = x.NativeStore.ReadBlock(handle, CShort(dw), sRecvBlock)
            If iRet < 0 Then
                Return dbErrDate
            End If

            Dim sLng As String

            sLng = sRecvBlock.Substring(0, 3)

            Try
                sLng = CInt(ah.LocalizedText.GetText(21568) & sLng).ToString
            Catch ex1 As Exception
                Return dbErrDate
            End Try
            sRecvResult = sRecvBlock.Substring(3, CInt(sLng))

            sRet = ae.CryptoHelper.Decrypt(sRecvResult, m_Key, m_IV)

            If sRet = "" Then
                Return dbErrDate
            End If
            If sRet.Length <> 14 Then
                Return dbErrDate
            End If

            dbErrDate = MiraLio.DateTime.mDateTime.FixDateTime2(sRet)

            If dbErrDate < New Date(2012, 2, 5) Then
                Return LicenseState.LicenseInfo.FallbackDate
            End If

            x.NativeStore.Disconnect(handle)
            Return dbErrDate

        Catch ex As Exception
            t.ErrorLogger.LogError(ex, ac.StringDecoder.Decode(ah.LocalizedText.GetText(21576)))
            Return dbErrDate
        End Try

    End Function

    ''' <summary>
    ''' Writes the date text from FixDateTime to slot 4, encrypted with the current key and IV, in
    ''' the same header format that ReadLastCheckDate parses.
    ''' </summary>
    Friend Function SaveCheckDate(ByVal checkDate As Date) As Boolean
        Dim handle As Integer = -1
        Dim iRet As Integer
        Dim iLng As Integer

        Try
            Dim sRet As String

            iRet = x.NativeStore.Startup()
            If iRet <= 0 Then
                Return False
            End If

            iRet = x.NativeStore.Connect(1, m_ServerId, App.Core.AppUtilities.Sequence)

            If iRet < 0 Then
                Return False
            End If
            handle = iRet
            iLng = 4
            sRet = MiraLio.DateTime.mDateTime.FixDateTime(checkDate)
            sRet = ae.CryptoHelper.Encrypt(sRet, m_Key, m_IV)

            If sRet = "" Then
                Return False
            End If

            ' The header is the cipher length in hexadecimal, prefixed when it has one or two
            ' digits. For example, a 44-character cipher gives 2C and takes the 21676 prefix,
            ' while a 300-character cipher gives 12C and is used unchanged.
            Dim sLenHex As String
            sLenHex = Hex(sRet.Length)
            If sLenHex.Length = 1 Then
                sLenHex = ah.LocalizedText.GetText(21668) & sLenHex
            ElseIf sLenHex.Length = 2 Then
                sLenHex = ah.LocalizedText.GetText(21676) & sLenHex
            End If

            sRet = sLenHex & sRet

            iRet = x.NativeStore.WriteBlock(handle, CType(iLng, Short), sRet)
            Return iRet >= 0

        Catch ex As Exception
            t.ErrorLogger.LogError(ex, ac.StringDecoder.Decode(ah.LocalizedText.GetText(21682)))
            Return False
        Finally
            ' handle starts at -1, so a failure before Connect skips Disconnect.
            If handle >= 0 Then
                x.NativeStore.Disconnect(handle)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Reads slot 2 and decrypts it with the current key, returning an empty string on any failure.
    ''' The handle is released in a separate block after the main Try, so an exception from
    ''' Disconnect cannot replace the result.
    ''' </summary>
    Friend Function ReadStoredRecord() As String
        Dim handle As Integer = -1  '斷線
        Dim sRecv As String
        Dim sRecvBlock As String

        sRecv = ""

        Try
            Dim iRet As Integer
            Dim sParts As String()

            iRet = x.NativeStore.Startup()
            If iRet <= 0 Then
                Exit Try
            End If
            iRet = x.NativeStore.Connect(1, m_ServerId, App.Core.AppUtilities.Sequence)

            If iRet < 0 Then
                Exit Try
            End If

            handle = iRet

            sRecvBlock = ReadSlotValue(2, handle)
            If sRecvBlock = "" Then
                Exit Try
            End If

            sRecv = ae.CryptoHelper.Decrypt(sRecvBlock, m_Key, m_IV)

            ' SaveRecord appends AltDelimiter and a tick count, so a two-part split returns the
            ' record without it. If the record itself contains AltDelimiter, the split has more
            ' parts and the whole decrypted text is kept. The exception is text containing the
            ' 21774 text, where the second part of a split on the 21800 text is used instead.
            If sRecv <> "" Then
                sParts = Split(sRecv, App.Core.AppUtilities.AltDelimiter, -1)
                If sParts.Length = 2 Then
                    sRecv = sParts(0)
                ElseIf sRecv.Contains(ah.LocalizedText.GetText(21774)) Then
                    sParts = Split(sRecv, ah.LocalizedText.GetText(21800), -1)
                    If sParts.Length > 1 Then
                        sRecv = sParts(1)
                    End If
                End If
            End If

        Catch ex As Exception
            t.ErrorLogger.LogError(ex, ac.StringDecoder.Decode(ah.LocalizedText.GetText(21806)))
            sRecv = ""
        End Try

        Try
            If handle >= 0 Then
                x.NativeStore.Disconnect(handle)
            End If
        Catch ex2 As Exception

        End Try

        ReadStoredRecord = sRecv

    End Function

    Friend Function SaveRecord(ByVal record As String) As Boolean

        Dim handle As Integer = -1  '斷線
        Dim iRet As Integer
        Dim iLng As Integer

        Try
            Dim sRet As String

            iRet = x.NativeStore.Startup() 'Socket 開啓
            If iRet <= 0 Then
                Return False
            End If
            iRet = x.NativeStore.Connect(1, m_ServerId, App.Core.AppUtilities.Sequence)

            If iRet < 0 Then
                Return False
            End If

            handle = iRet
            iLng = 2
            ' The tick count makes the encrypted text differ on every save of the same record, and
            ' ReadStoredRecord strips it again.
            sRet = record & App.Core.AppUtilities.AltDelimiter & Now.Ticks
            sRet = ae.CryptoHelper.Encrypt(sRet, m_Key, m_IV)

            If sRet = "" Then
                Return False
            End If

            ' Uses the same length header as SaveCheckDate, written to slot 2.
            Dim sLenHex As String
            sLenHex = Hex(sRet.Length)
            If sLenHex.Length = 1 Then
                sLenHex = ah.LocalizedText.GetText(21898) & sLenHex
            ElseIf sLenHex.Length = 2 Then
                sLenHex = ah.LocalizedText.GetText(21906) & sLenHex
            End If

            sRet = sLenHex & sRet

            iRet = x.NativeStore.WriteBlock(handle, CType(iLng, Short), sRet)
            Return iRet >= 0

        Catch ex As Exception
            t.ErrorLogger.LogError(ex, ac.StringDecoder.Decode(ah.LocalizedText.GetText(21912)))
            Return False
        Finally
            If handle >= 0 Then
                x.NativeStore.Disconnect(handle)
            End If
        End Try

    End Function

End Module
End Namespace
