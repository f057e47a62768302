Imports System.Globalization

Namespace Core
''' <summary>
''' Checks and value readers for the DataSets that the configuration and the licence server give.
''' </summary>
Public NotInheritable Class CommonFunctions

    ''' <summary>
    ''' True when the DataSet has a first table with at least one row; with CheckAllTables every
    ''' table must have one.
    ''' </summary>
    Public Shared Function IsValidDataSet(ByVal dsData As DataSet, ByVal CheckAllTables As Boolean) As Boolean
        If dsData Is Nothing OrElse dsData.Tables.Count = 0 Then Return False
        If Not CheckAllTables Then Return dsData.Tables(0).Rows.Count > 0
        For Each dtTable As DataTable In dsData.Tables
            If dtTable.Rows.Count = 0 Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' True when the DataSet holds the named table and it has at least one row.
    ''' </summary>
    Public Shared Function IsValidDataTable(ByVal dsData As DataSet, ByVal TableName As String) As Boolean
        If dsData Is Nothing OrElse Not dsData.Tables.Contains(TableName) Then Return False
        Return dsData.Tables(TableName).Rows.Count > 0
    End Function

    ''' <summary>
    ''' The row's value of the column, or DefaultValue when the column is missing or null.
    ''' </summary>
    Public Shared Function BindDBValue(ByVal drRow As DataRow, ByVal ColumnName As String, ByVal DefaultValue As Object) As Object
        If drRow Is Nothing OrElse Not drRow.Table.Columns.Contains(ColumnName) OrElse IsDBNull(drRow(ColumnName)) Then
            Return DefaultValue
        End If
        Return drRow(ColumnName)
    End Function

    ''' <summary>
    ''' The row's date in the given pattern, or Date.MinValue when it is missing or does not fit.
    ''' </summary>
    Public Shared Function BindDBDate(ByVal drRow As DataRow, ByVal ColumnName As String, ByVal DateFormat As String) As Date
        Dim dtValue As Date = Date.MinValue
        Dim objValue As Object = BindDBValue(drRow, ColumnName, Nothing)
        If objValue Is Nothing Then Return Date.MinValue
        If TypeOf objValue Is Date Then Return objValue
        If Not Date.TryParseExact(objValue.ToString.Trim, DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, dtValue) Then
            Return Date.MinValue
        End If
        Return dtValue
    End Function

    ''' <summary>
    ''' True when the settings table has the column and its first row holds a value.
    ''' </summary>
    Public Shared Function IsDBSettingAvailable(ByVal SettingName As String, ByVal dtSettings As DataTable) As Boolean
        If dtSettings Is Nothing OrElse Not dtSettings.Columns.Contains(SettingName) OrElse dtSettings.Rows.Count = 0 Then
            Return False
        End If
        Return Not IsDBNull(dtSettings.Rows(0)(SettingName))
    End Function

End Class
End Namespace
