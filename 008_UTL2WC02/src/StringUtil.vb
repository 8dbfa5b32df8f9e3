Option Explicit On
Option Strict On

Imports System
Imports System.Data

''' <summary>
'''   機能　　　：　文字列処理クラス
'''   備考　　　：　
''' </summary>
Public Class StringUtil

    '3DES暗号キー
    Public Shared ReadOnly T_DES_KEY As String = "<DES_KEY_PLACEHOLDER>"         ' キーは任意の文字列を指定可能
    ''' <summary>
    ''' Both strings are UTF-8 encoded and then sized by ResizeBytesArray to 24 key bytes and 8 IV
    ''' bytes, so text of any length is accepted. Changing either value makes text encrypted earlier
    ''' impossible to decrypt.
    ''' </summary>
    Public Shared ReadOnly T_DES_IV As String = "<DES_IV_PLACEHOLDER>"          ' キーは任意の文字列を指定可能

    ''' <summary>
    '''   機能　　　：　GUID生成
    '''   戻り値    ：　GUID
    '''   備考　　　：　
    ''' </summary>
    Public Shared Function getGUID() As String
        ' Returns a new random GUID in the default hyphenated 36-character form (8-4-4-4-12 hex
        ' digits).
        Return Guid.NewGuid.ToString
    End Function

    ''' <summary>
    '''   機能　　　：　GUIDの生成とSHA変換
    '''   戻り値    ：　SHA変換された文字列
    '''   備考　　　：　
    ''' </summary>
    Public Shared Function chgSHAfromGUID() As String

        ' Hashes a fresh GUID with SHA-512, giving a 128-character lowercase hex string that
        ' differs on each call.
        Return chgSHA(getGUID())

    End Function

    ''' <summary>
    '''   機能　　　：　GUIDの生成とSHA1変換
    '''   戻り値    ：　SHA1変換された文字列
    '''   備考　　　：　
    ''' </summary>
    Public Shared Function chgSHA1fromGUID() As String

        ' Same as chgSHAfromGUID but with SHA-1, giving 40 hex characters.
        Return chgSHA1(getGUID())

    End Function

    ''' <summary>
    '''   機能　　　：　文字列のSHA変換
    '''   戻り値    ：　SHA変換された文字列
    '''   備考　　　：　
    ''' </summary>
    Public Shared Function chgSHA(ByVal chgString As String) As String
        ' The result is empty for empty input, for Nothing (Length throws and the Catch handles
        ' it) and for any hashing failure. Callers therefore cannot tell these cases apart by the
        ' return value.
        Dim strRtn As String = String.Empty
        Dim chgBytes() As Byte
        Dim shaBytes() As Byte
        Dim work1 As Byte
        Dim work2 As System.Text.StringBuilder = New System.Text.StringBuilder

        Try
            If chgString.Length = 0 Then
                Exit Try
            End If
            ' SHA変換
            Dim sha As New System.Security.Cryptography.SHA512Managed()
            ReDim chgBytes(0 To (chgString.Length))
            ' The text is hashed as UTF-8 bytes, so the same string always yields the same digest.
            chgBytes = System.Text.Encoding.UTF8.GetBytes(chgString)
            shaBytes = sha.ComputeHash(chgBytes)
            ' SHAハッシュ値を、16進数を表す文字列に変換
            For Each work1 In shaBytes
                ' Each byte becomes two lowercase hex digits; for example, 10 becomes 0a. The 64
                ' SHA-512 bytes therefore give 128 characters.
                work2.Append(work1.ToString("x2"))
            Next
            strRtn = work2.ToString()

            ' エラー時はブランクを返す
        Catch ex As Exception
            strRtn = String.Empty
        Finally

        End Try

        Return strRtn

    End Function

    ''' <summary>
    '''   機能　　　：　文字列のSHA変換
    '''   戻り値    ：　SHA変換された文字列（失敗時はブランク）
    '''   備考　　　：　
    ''' </summary>
    Public Shared Function chgSHA1(ByVal chgString As String) As String
        ' Same steps as chgSHA but with SHA-1, so the 20 digest bytes give 40 hex characters.
        ' Empty, Nothing or failing input returns empty.
        Dim strRtn As String = String.Empty
        Dim chgBytes() As Byte
        Dim shaBytes() As Byte
        Dim work1 As Byte
        Dim work2 As System.Text.StringBuilder = New System.Text.StringBuilder

        Try
            If chgString.Length = 0 Then
                Exit Try
            End If
            ' SHA変換
            Dim sha As New System.Security.Cryptography.SHA1Managed
            ReDim chgBytes(0 To (chgString.Length))
            chgBytes = System.Text.Encoding.UTF8.GetBytes(chgString)
            shaBytes = sha.ComputeHash(chgBytes)
            ' SHAハッシュ値を、16進数を表す文字列に変換
            For Each work1 In shaBytes
                work2.Append(work1.ToString("x2"))
            Next
            strRtn = work2.ToString()

            ' エラー時はブランクを返す
        Catch ex As Exception
            strRtn = String.Empty
        Finally

        End Try

        Return strRtn

    End Function
    ''' <summary>
    '''   機能　　　：　NVL関数
    '''   戻り値    ：　　指定されたデータテーブル・行のフィールドのデータがnullの場合の代替文字列
    '''   備考　　　：　VB.NETの [ => If(A, B) ] に該当
    ''' </summary>
    Public Shared Function nvl(ByVal chkDataTable As DataTable, ByVal chkDataRow As Integer, ByVal chkColomn As Integer, ByVal value As String) As String
        ' Returns the cell at row chkDataRow, column chkColomn as a string, substituting value
        ' when the cell is DBNull. An empty table, an out-of-range index, or a cell CStr cannot
        ' convert all return empty instead of throwing. For example, a cell holding Integer 42
        ' returns "42".
        Dim strRtn As String = String.Empty

        Try
            If chkDataTable.Rows.Count = 0 Then
                Exit Try
            End If

            If chkDataTable.Rows(chkDataRow).Item(chkColomn) Is System.DBNull.Value Then
                strRtn = value
            Else
                strRtn = CStr(chkDataTable.Rows(chkDataRow).Item(chkColomn))
            End If

        Catch ex As Exception
            strRtn = String.Empty
        End Try

        Return strRtn

    End Function

    ''' <summary>
    '''   機能　　　：　NVL関数
    '''   戻り値    ：　　指定されたデータテーブル・行のフィールドのデータがnullの場合の代替文字列
    '''   備考　　　：　VB.NETの [ => If(A, B) ] に該当
    ''' </summary>
    Public Shared Function nvl(ByVal chkDataTable As DataTable, ByVal chkDataRow As Integer, ByVal chkColomn As String, ByVal value As String) As String
        ' Same as the column-index overload but finds the column by name. An unknown name throws
        ' inside Try and yields an empty string.
        Dim strRtn As String = String.Empty

        Try
            If chkDataTable.Rows.Count = 0 Then
                Exit Try
            End If

            If chkDataTable.Rows(chkDataRow).Item(chkColomn) Is System.DBNull.Value Then
                strRtn = value
            Else
                strRtn = CStr(chkDataTable.Rows(chkDataRow).Item(chkColomn))
            End If

        Catch ex As Exception
            strRtn = String.Empty
        End Try

        Return strRtn

    End Function

    ''' <summary>
    '''   機能　　　：　空文字列のnull置換
    '''   備考　　　：　
    ''' </summary>
    Public Shared Function emptyToDBNull(ByVal inVal As String) As Object
        ' Maps Nothing or empty to DBNull.Value, so the result can be bound directly as a database
        ' NULL parameter. Any other string, including whitespace, passes through unchanged.
        Dim rtnVal As Object = Nothing

        If String.IsNullOrEmpty(inVal) Then
            rtnVal = DBNull.Value
        Else
            rtnVal = inVal
        End If

        Return rtnVal
    End Function

    ''' <summary>
    '''   機能　　　：　DES暗号化
    '''   戻り値    ：　 暗号化された値
    '''             ：　 変換失敗時は例外をスロー
    '''   備考　　　：　
    ''' </summary>
    Public Shared Function chgEncryptDES(ByVal chgString As String) As String
        ' The text is taken as UTF-16 (Encoding.Unicode) bytes and written through a Triple DES
        ' encrypting CryptoStream into a MemoryStream. The stream uses the provider's default mode
        ' and padding, and the ciphertext is returned as Base64. chgDecryptDES reverses exactly
        ' these steps, so the encodings in both methods must stay matched.
        Dim cs As Security.Cryptography.CryptoStream = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Dim bResults() As Byte = Nothing
        Try
            Dim bSource() As Byte = System.Text.Encoding.Unicode.GetBytes(chgString)
            Dim td As New Security.Cryptography.TripleDESCryptoServiceProvider
            '暗号化対象データを書き込むメモリストリーム
            ms = New System.IO.MemoryStream
            '暗号化するためのストリーム
            cs = New Security.Cryptography.CryptoStream(ms, td.CreateEncryptor(ResizeBytesArray(System.Text.Encoding.UTF8.GetBytes(T_DES_KEY), 24), ResizeBytesArray(System.Text.Encoding.UTF8.GetBytes(T_DES_IV), 8)), Security.Cryptography.CryptoStreamMode.Write)
            'バイトデータの書き込み
            cs.Write(bSource, 0, bSource.Length)
            '最後の部分を書き込む
            cs.FlushFinalBlock()

        Catch ex As Exception
            ' The error goes to the caller, but Finally still closes both streams first.
            Throw ex
        Finally
            If Not cs Is Nothing Then
                cs.Close()
                cs.Dispose()
            End If
            If Not ms Is Nothing Then
                '結果を取り出す
                bResults = ms.ToArray
                ms.Close()
                ms.Dispose()
            End If
        End Try

        chgString = Convert.ToBase64String(bResults)

        Return chgString

    End Function

    ''' <summary>
    '''   機能　　　：　DES複号化
    '''   戻り値    ：　 複号化された値
    '''             ：　 変換失敗時は例外をスロー
    '''   備考　　　：　
    ''' </summary>
    Public Shared Function chgDecryptDES(ByVal chgString As String) As String
        Dim bytein As Byte()
        Dim cs As Security.Cryptography.CryptoStream = Nothing
        Dim ms As System.IO.MemoryStream = Nothing
        Dim bResults() As Byte = Nothing
        Try
            ' Input must be Base64 from chgEncryptDES. Malformed Base64 throws FormatException
            ' here, and a wrong key or altered data normally fails in FlushFinalBlock with a
            ' padding error; both reach the caller.
            bytein = Convert.FromBase64String(chgString)
            Dim td As New Security.Cryptography.TripleDESCryptoServiceProvider
            ms = New System.IO.MemoryStream
            'TripleDESCryptoServiceProviderオブジェクトの作成（共有キーとベクトルを設定）
            '複号化するためのストリーム
            cs = New Security.Cryptography.CryptoStream(ms, td.CreateDecryptor(ResizeBytesArray(System.Text.Encoding.UTF8.GetBytes(T_DES_KEY), 24), _
                ResizeBytesArray(System.Text.Encoding.UTF8.GetBytes(T_DES_IV), 8)), Security.Cryptography.CryptoStreamMode.Write)
            '暗号データを書き込む
            cs.Write(bytein, 0, bytein.Length)
            ' Writes the last block and removes its padding; without this call the final plaintext
            ' bytes would be missing.
            cs.FlushFinalBlock()
        Catch ex As Exception
            Throw ex
        Finally
            If Not cs Is Nothing Then
                cs.Close()
                cs.Dispose()
            End If
            If Not ms Is Nothing Then
                '結果を取り出す
                bResults = ms.ToArray
                ms.Close()
                ms.Dispose()
            End If
        End Try

        '文字列に変換
        chgString = System.Text.Encoding.Unicode.GetString(bResults)

        Return chgString

    End Function

    ''' <summary>
    '''   機能　　　：　指定された長さに応じた暗号バイトデータの作成（関数）
    '''   戻り値    ：　 指定した長さの暗号バイトデータ
    '''   備考　　　：　
    ''' </summary>
    Private Shared Function ResizeBytesArray(ByVal data() As Byte, ByVal newSize As Integer) As Byte()
        '同じ長さの場合はそのまま返す
        If data.Length = newSize Then
            ' An array that already has the requested size is returned as the same instance.
            Return data
        Else
            ' Shorter input is copied and padded with zero bytes. Longer input is folded so that
            ' byte i is XOR-ed into position i mod newSize.
            Dim newData(newSize - 1) As Byte
            Dim count As Integer = 0
            If data.Length <= newSize Then
                For i As Integer = 0 To data.Length - 1
                    newData(i) = data(i)
                Next
            Else
                ' Example with 10 bytes folded into 8: bytes 0 to 7 fill positions 0 to 7 (XOR
                ' with the initial zeros), then bytes 8 and 9 are XOR-ed into positions 0 and 1.
                For i As Integer = 0 To data.Length - 1
                    '   XOR演算をする
                    newData(count) = CByte(newData(count) Xor data(i))
                    count = count + 1
                    If newData.Length <= count Then
                        count = 0
                    End If
                Next
            End If
            Return newData
        End If
    End Function


End Class
