''' <summary>
''' データベースアクセスの結果となるデータと状態を撮るためのインタフェース
''' </summary>
''' <remarks>
''' Proxy Class等に実装されることを予定している．
''' </remarks>
Public Interface IDataAccessResult

#Region "Properties"
    ''' <summary>
    ''' 処理結果となるすべてのデータが格納されるDataSet
    ''' </summary>
    ''' <remarks>
    ''' DataTableを DataSet.Add(DataTable) してください．
    ''' TableName で識別するので，TableName を設定してください．
    ''' </remarks>
    ReadOnly Property DataSet() As DataSet
    ''' <summary>
    ''' すべてのテーブル名と数を設定
    ''' </summary>
    ''' <remarks>
    ''' Column0 : テーブル名
    ''' Column1 : 数
    ''' </remarks>
    ReadOnly Property StatusTable() As DataTable
    ''' <summary>
    ''' 処理結果コード（0:正常）
    ''' </summary>
    ReadOnly Property ResultCode() As Integer
    ''' <summary>
    ''' 処理結果のエラー種別
    ''' </summary>
    ReadOnly Property ErrorType() As String
    ''' <summary>
    ''' 処理結果ErrorMessage
    ''' </summary>
    ''' <remarks>
    ''' 処理結果が0以外のときにErrorTypeに対するメッセージまたは任意メッセージをセット
    ''' 0のときは空（nothing ではなく，String.Emptyとする）
    ''' </remarks>
    ReadOnly Property ErrorMessage() As String
    ''' <summary>
    ''' SQLエラーコード
    ''' </summary>
    ReadOnly Property SQLErrorCode() As String
    ''' <summary>
    ''' SQLエラーメッセージ
    ''' </summary>
    ReadOnly Property SQLErrorMessage() As String

    ''' <summary>
    ''' セッションID
    ''' </summary>
    ReadOnly Property SessionID() As String
#End Region

End Interface


''' <summary>
''' クエリー結果をもつ実行結果の基本機能を定義したインタフェース
''' </summary>
Public Interface IDataQueryResult
    Inherits IDataAccessResult

#Region "Properties"
    ''' <summary>
    ''' DataSet.Tables(0).Row(0)あるいは DataSet.Tables(0).Column(0)の値に近いもの
    ''' 
    ''' 1つの値を取るためのプロパティ
    ''' </summary>
    ReadOnly Property UniqueResult() As Object
    ''' <summary>
    ''' DataSet.Tables(0).Row(0)と等価
    ''' </summary>
    ReadOnly Property FirstRow() As DataRow
#End Region

End Interface

''' <summary>
''' データベースアクセスの結果不整合の場合の例外
''' </summary>
Public Class DataAccessResultException
    Inherits System.Exception

    ''' <summary>
    ''' Result must not be Nothing, since its ErrorType and ErrorMessage are read to build the
    ''' message before anything is stored.
    ''' </summary>
    Public Sub New(ByVal Result As IDataAccessResult)
        ' The text has the form "[ErrorType] ErrorMessage"; ResultCode and the SQL error fields
        ' appear only through Result.
        MyBase.New("[" + Result.ErrorType + "] " + Result.ErrorMessage)
        Me.Result = Result
    End Sub

    ''' <summary>
    ''' Set only in the constructor, so a handler can read the full result behind the message,
    ''' including ResultCode and the SQL error code and text.
    ''' </summary>
    Public ReadOnly Result As IDataAccessResult
End Class
