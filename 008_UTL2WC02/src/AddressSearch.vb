Imports System.Reflection
Imports UTL2LO03

''' <summary>
''' 住所検索ダイアログ。郵便番号に該当する住所（漢字・カナ）を検索し（UTL2WC021101）、選ばれた
''' 住所を呼出し元へ返す。初期登録（InitialRegister の「表示」ボタン）から名前で呼ばれる。
''' </summary>
Public Class AddressSearch

    ''' <summary>
    ''' 住所検索を表示する。
    ''' </summary>
    ''' <param name="parentForm">親フォーム（Nothing 可）</param>
    ''' <param name="childParams">(0) 郵便番号（"123-4567"）</param>
    ''' <param name="outParams">「はい」のとき "addressKanji", "addressKana"（該当なしは空）</param>
    ''' <returns>はい: OK、いいえ・検索エラー: Cancel</returns>
    Public Function ExecAddressSearch(ByRef parentForm As Object, _
                                      Optional ByVal childParams As Object() = Nothing, _
                                      Optional ByRef outParams As Hashtable = Nothing) As DialogResult
        ' childParams must hold the postal code even though the parameter is Optional. This line
        ' sits outside the Try, so a failure here goes to the caller.
        Dim postalCode As String = CStr(childParams(0))
        Try
            ' The accessor is disposed after binding, but the bound DataTable stays in use by the
            ' list box.
            Using accessor As New DataAccessor(Nothing)
                Dim result As IDataQueryResult = accessor.ExecuteQuery("UTL2WC021101", {"PostalCode"}, {postalCode})
                ' A non-zero result code is turned into an exception, so it follows the same log,
                ' message and Cancel path as other failures.
                If result.ResultCode <> 0 Then
                    Throw New Exception(result.ErrorMessage)
                End If
                ' DisplayMember is set before DataSource, so the list shows the kanji column as
                ' soon as it is bound.
                lbxAddresses.DisplayMember = "address_kanji"
                lbxAddresses.DataSource = result.DataSet.Tables(0)
            End Using
        Catch ex As Exception
            Logger.AppLog.Error(Me.GetType.Namespace, String.Empty, "住所検索エラー：予期しない例外エラーが発生しました。【メソッド】" & MethodBase.GetCurrentMethod.Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
            ' On failure the message is shown and Cancel is returned without ever opening the
            ' dialog.
            messageTitle("UTL_E20021", "住所検索", "住所")
            Return DialogResult.Cancel
        End Try

        lblPostalCodeValue.Text = postalCode
        ' This fills the text boxes for the candidate selected initially. With no rows, they stay
        ' empty and OK returns empty strings.
        ShowAddress()
        ' outParams is written only on OK, so the caller must pass a non-Nothing Hashtable.
        If ShowDialog(DirectCast(parentForm, IWin32Window)) = DialogResult.OK Then
            outParams("addressKanji") = txtAddressKanji.Text
            outParams("addressKana") = txtAddressKana.Text
        End If
        ' The form's own DialogResult is returned, as set when ShowDialog closed.
        Return DialogResult
    End Function

    Private Sub lbxAddresses_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbxAddresses.SelectedIndexChanged
        ShowAddress()
    End Sub

    ''' <summary>
    ''' 選ばれた候補の住所（漢字・カナ）を表示する。候補がなければ空。
    ''' </summary>
    Private Sub ShowAddress()
        Dim row As DataRowView = TryCast(lbxAddresses.SelectedItem, DataRowView)
        txtAddressKanji.Text = If(row Is Nothing, String.Empty, row("address_kanji").ToString)
        txtAddressKana.Text = If(row Is Nothing, String.Empty, row("address_kana").ToString)
    End Sub

End Class
