' Builds one-row DataTables, either copying a DataRow's schema and values or pairing name, value
' and type arrays column by column. The names-and-values overload infers each column type from its
' value and then calls the typed overload.
Imports System
Friend Class NamedParamsUtils
    Private Sub New()
    End Sub

    ''' <summary>
    ''' 単一行を持つデータテーブルを作成
    ''' </summary>
    ''' <param name="drRow">Rowを持つDataRow</param>
    ''' <returns>単一行を持つデータテーブル</returns>
    ''' <remarks></remarks>
    Friend Shared Function createDataTable(ByVal drRow As DataRow) As DataTable

        Dim newTable As DataTable = New DataTable()

        ' Only column names and types are copied; constraints, keys and the source table's other
        ' rows are not.
        For Each col As DataColumn In drRow.Table.Columns
            newTable.Columns.Add(col.ColumnName, col.DataType)
        Next

        Dim newRow As DataRow = newTable.NewRow()
        For i As Integer = 0 To newTable.Columns.Count - 1
            ' Copying by ordinal works because the columns were added in the source table's order.
            newRow(i) = drRow(i)
        Next
        newTable.Rows.Add(newRow)

        Return newTable

    End Function


    ''' <summary>
    ''' 単一行を持つデータテーブルを作成
    ''' </summary>
    ''' <param name="ParamNames"></param>
    ''' <param name="ParamValues"></param>
    ''' <param name="ParamTypes"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function createDataTable(ByVal ParamNames As String(), _
                                           ByVal ParamValues As Object(), _
                                           ByVal ParamTypes As Type()) As DataTable

        Dim newTable As DataTable = New DataTable()

        ' Paramの数だけ、カラム生成 
        Dim Cnt As Integer = ParamValues.Count - 1
        ' Column count follows ParamValues: shorter ParamNames or ParamTypes throw
        ' IndexOutOfRangeException, longer ones are ignored, duplicate names throw, and an empty
        ' array gives one empty row. Example: names {"A","B"}, values {1,"x"} give A as Int32 and
        ' B as String.
        For i As Integer = 0 To Cnt
            newTable.Columns.Add(ParamNames(i), ParamTypes(i))
        Next

        Dim NewRow As DataRow = newTable.NewRow()
        For i As Integer = 0 To Cnt
            NewRow(i) = ParamValues(i)
        Next

        newTable.Rows.Add(NewRow)

        Return newTable

    End Function

    ''' <summary>
    ''' 単一行を持つデータテーブルを作成
    ''' 各データに応じたデータ型を持つ列を持つ
    ''' </summary>
    ''' <param name="ParamNames">パラメータ名</param>
    ''' <param name="ParamValues">パラメータ値（1Row）</param>
    ''' <returns>単一行を持つDataTable</returns>
    ''' <remarks></remarks>
    Friend Shared Function createDataTable(ByVal ParamNames As String(), _
                                           ByVal ParamValues As Object()) As DataTable

        Dim newTable As DataTable = New DataTable()

        Dim Cnt As Integer = ParamValues.Count - 1
        Dim ParamTypes(Cnt) As Type
        For i As Integer = 0 To Cnt
            ' A Nothing value throws NullReferenceException here, so null parameters need the
            ' typed overload.
            ParamTypes(i) = ParamValues(i).GetType
        Next

        Return createDataTable(ParamNames, ParamValues, ParamTypes)

    End Function

End Class
