''' <summary>
''' バッチSQL情報を実体化する型のクラス
''' </summary>
''' <remarks>
''' 20220331:データアクセス層変更開発
''' </remarks>
Public Class BatchSqlInfo

    ''' <summary>
    ''' バッチSQL情報を実体化する型の1単位
    ''' </summary>
    ''' <remarks>
    ''' C.f. SQL拡張情報管理機能仕様書(UTL2SP01)
    ''' 20220331:データアクセス層変更開発
    ''' </remarks>
    ''' <param name="sql">SqlId, 実行コード, 連番</param>
    ''' <param name="params">パラメータ名, 型, パラメータ値</param>
    Private Structure BatchUnit
        ''' <summary>
        ''' Holds one batch entry, the SQL descriptor and its named-parameter table, together in one
        ''' list slot. Both indexers below therefore read the matching pair from the same position.
        ''' </summary>
        Friend sql As SQLInfo
        Friend params As DataTable
        Friend Sub New(ByVal sql As SQLInfo, ByVal params As DataTable)
            Me.sql = sql
            Me.params = params
        End Sub
    End Structure


    ''' <summary>
    ''' Entries are kept as boxed BatchUnit values in insertion order, and the Add order is the
    ''' index used by SqlInfo and NamedParams. Nothing is sorted or deduplicated, so adding the same
    ''' SqlID twice gives two entries.
    ''' </summary>
    Private ReadOnly units As IList = New ArrayList()

    ''' <summary>
    ''' バッチSQL情報を実体化する型の項目数を返します
    ''' </summary>
    ''' <remarks>
    ''' 20220331:データアクセス層変更開発
    ''' </remarks>
    Public ReadOnly Property Count() As Integer
        Get
            Return units.Count
        End Get
    End Property

    ''' <summary>
    ''' This is the default property, so an instance can be indexed directly, as in batch(0). The
    ''' item is unboxed back to BatchUnit, and an index outside 0 to Count - 1 throws
    ''' ArgumentOutOfRangeException from the list.
    ''' </summary>
    Default Public ReadOnly Property SqlInfo(ByVal index As Integer) As SQLInfo
        Get
            Dim unit As BatchUnit = CType(units.Item(index), BatchUnit)
            Return unit.sql
        End Get
    End Property
    ''' <summary>
    ''' Returns the stored DataTable reference, so edits to the returned table change what the batch
    ''' holds.
    ''' </summary>
    Public ReadOnly Property NamedParams(ByVal index As Integer) As DataTable
        Get
            Dim unit As BatchUnit = CType(units.Item(index), BatchUnit)
            Return unit.params
        End Get
    End Property

    ''' <summary>
    ''' バッチSQL情報を実体化する型の項目を全て削除します
    ''' </summary>
    ''' <remarks>
    ''' 20220331:データアクセス層変更開発
    ''' </remarks>
    Public Sub Clear()
        ' Afterwards Count is 0 and any index throws.
        units.Clear()
    End Sub

    ''' <summary>
    ''' String overloads wrap the ID in a new SQLInfo. Overloads without parameters store an empty
    ''' DataTable instead of Nothing, so NamedParams gives a usable table for those entries.
    ''' </summary>
    Public Sub Add(ByVal SqlID As String)
        units.Add(New BatchUnit(New SQLInfo(SqlID), New DataTable()))
    End Sub
    Public Sub Add(ByVal SqlID As String, ByVal Params As DataTable)
        ' Copy detaches the stored table from the caller's table, so later changes to the argument
        ' do not alter the batch. A Nothing table throws here before anything is added.
        units.Add(New BatchUnit(New SQLInfo(SqlID), Params.Copy()))
    End Sub
    Public Sub Add(ByVal SqlID As String, ByVal Params As DataRow)
        ' Building the table from a DataRow, or from name, value and optional type arrays, is left
        ' to NamedParamsUtils.createDataTable.
        units.Add(New BatchUnit(New SQLInfo(SqlID), NamedParamsUtils.createDataTable(Params)))
    End Sub
    Public Sub Add(ByVal SqlID As String, ByVal ParamNames As String(), ByVal ParamValues As Object())
        units.Add(New BatchUnit(New SQLInfo(SqlID), NamedParamsUtils.createDataTable(ParamNames, ParamValues)))
    End Sub
    Public Sub Add(ByVal SqlID As String, ByVal ParamNames As String(), ByVal ParamValues As Object(), ByVal ParamTypes As System.Type())
        units.Add(New BatchUnit(New SQLInfo(SqlID), NamedParamsUtils.createDataTable(ParamNames, ParamValues, ParamTypes)))
    End Sub

    ''' <summary>
    ''' SQLInfo overloads store the caller's instance as given instead of creating one from an ID.
    ''' </summary>
    Public Sub Add(ByVal SqlInfo As SQLInfo)
        units.Add(New BatchUnit(SqlInfo, New DataTable()))
    End Sub
    Public Sub Add(ByVal SqlInfo As SQLInfo, ByVal Params As DataTable)
        units.Add(New BatchUnit(SqlInfo, Params.Copy()))
    End Sub
    Public Sub Add(ByVal SqlInfo As SQLInfo, ByVal Params As DataRow)
        units.Add(New BatchUnit(SqlInfo, NamedParamsUtils.createDataTable(Params)))
    End Sub
    Public Sub Add(ByVal SqlInfo As SQLInfo, ByVal ParamNames As String(), ByVal ParamValues As Object())
        units.Add(New BatchUnit(SqlInfo, NamedParamsUtils.createDataTable(ParamNames, ParamValues)))
    End Sub
    Public Sub Add(ByVal SqlInfo As SQLInfo, ByVal ParamNames As String(), ByVal ParamValues As Object(), ByVal ParamTypes As System.Type())
        units.Add(New BatchUnit(SqlInfo, NamedParamsUtils.createDataTable(ParamNames, ParamValues, ParamTypes)))
    End Sub

End Class
