Imports System.Runtime.InteropServices

Namespace ImeComposition
''' <summary>
''' 漢字入力テキストボックスでIME変換が確定した時の読みを、カナ入力テキストボックスへ追記する
''' </summary>
''' <remarks>
''' 漢字テキストボックスのウィンドウメッセージ WM_IME_COMPOSITION を受け、確定文字列の読み
''' (GCS_RESULTREADSTR) を IMM32 から取り出して Converted イベントを発生させる。
''' IMEの無い環境ではこのメッセージが届かないため、何もしない。
''' </remarks>
Public Class ImeYomiConversion
        Inherits NativeWindow

        ''' <summary>
        ''' These are the Windows IME composition message and its lParam flags for the result
        ''' reading and the result string.
        ''' </summary>
        Private Const WM_IME_COMPOSITION As Integer = &H10F
        Private Const GCS_RESULTREADSTR As Integer = &H200
        Private Const GCS_RESULTSTR As Integer = &H800

        <DllImport("imm32.dll")>
        Private Shared Function ImmGetContext(ByVal hWnd As IntPtr) As IntPtr
        End Function

        <DllImport("imm32.dll")>
        Private Shared Function ImmReleaseContext(ByVal hWnd As IntPtr, ByVal hIMC As IntPtr) As Boolean
        End Function

        <DllImport("imm32.dll", CharSet:=CharSet.Unicode)>
        Private Shared Function ImmGetCompositionStringW(ByVal hIMC As IntPtr, ByVal dwIndex As Integer, ByVal lpBuf As Byte(), ByVal dwBufLen As Integer) As Integer
        End Function

        ''<summary>読みを取得する漢字テキストボックス</summary>
        Private ReadOnly kanjiBox As TextBox
        ''<summary>読みを追記するカナテキストボックス</summary>
        Private ReadOnly kanaBox As TextBox

        ''<summary>読み取得の有効/無効</summary>
        Public Property Enabled As Boolean

        ''<summary>変換が確定された時のイベント</summary>
        Public Event Converted(ByVal sender As Object, ByVal e As ConvertedEventArgs)

        ''' -------------------------------------------------------------------------------------------
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="kanjiTextBox">漢字入力テキストボックス</param>
        ''' <param name="kanaTextBox">カナ入力テキストボックス</param>
        ''' -------------------------------------------------------------------------------------------
        Public Sub New(ByVal kanjiTextBox As TextBox, ByVal kanaTextBox As TextBox)
            kanjiBox = kanjiTextBox
            kanaBox = kanaTextBox
            ' The handle can be recreated, so the window is re-subclassed on each HandleCreated
            ' and released when the handle is destroyed.
            AddHandler kanjiBox.HandleCreated, Sub() AssignHandle(kanjiBox.Handle)
            AddHandler kanjiBox.HandleDestroyed, Sub() ReleaseHandle()
            ' HandleCreated will not fire for a handle that already exists, so attach to it at
            ' once.
            If kanjiBox.IsHandleCreated Then AssignHandle(kanjiBox.Handle)
        End Sub

        Protected Overrides Sub WndProc(ByRef m As Message)
            ' Only finished compositions that carry a reading are handled, and only while Enabled.
            ' The form's Enter and Leave handlers switch Enabled on and off.
            If Enabled AndAlso m.Msg = WM_IME_COMPOSITION AndAlso (m.LParam.ToInt64() And GCS_RESULTREADSTR) <> 0 Then
                Dim hIMC As IntPtr = ImmGetContext(m.HWnd)
                Try
                    ' The converted string is used only to tell whether the result is a single
                    ' character.
                    Dim kanji As String = GetCompositionString(hIMC, GCS_RESULTSTR)
                    Dim yomi As String = GetCompositionString(hIMC, GCS_RESULTREADSTR)
                    OnConverted(New ConvertedEventArgs(yomi, kanji.Length = 1, yomi.Length))
                Finally
                    ' The IME context is released in Finally, even if a Converted handler throws.
                    ImmReleaseContext(m.HWnd, hIMC)
                End Try
            End If
            ' The base WndProc always runs, so the kanji box still receives the composed text
            ' itself.
            MyBase.WndProc(m)
        End Sub

        ''' <summary>
        ''' 確定した読みを半角カナにしてカナテキストボックスへ追記し、Converted を発生させる
        ''' </summary>
        Private Sub OnConverted(ByVal e As ConvertedEventArgs)
            ' StrConv with locale &H411 (Japanese) turns the reading into half-width katakana,
            ' e.g. "かぶ" becomes "ｶﾌﾞ". It is appended, not replaced, so successive conversions
            ' build up the kana.
            kanaBox.AppendText(StrConv(e.YomiString, VbStrConv.Katakana Or VbStrConv.Narrow, &H411))
            RaiseEvent Converted(Me, e)
        End Sub

        Private Shared Function GetCompositionString(ByVal hIMC As IntPtr, ByVal index As Integer) As String
            ' The first call with no buffer and length 0 returns the size in bytes. Zero or a
            ' negative error code gives an empty string.
            Dim size As Integer = ImmGetCompositionStringW(hIMC, index, Nothing, 0)
            If size <= 0 Then Return String.Empty
            ' The buffer is sized in bytes of UTF-16, so a 3-character reading needs 6 bytes.
            Dim buf(size - 1) As Byte
            ImmGetCompositionStringW(hIMC, index, buf, size)
            Return System.Text.Encoding.Unicode.GetString(buf)
        End Function

    End Class
End Namespace
