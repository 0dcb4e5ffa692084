''' <summary>
''' Turns delimited text into a DataTable: the first line gives the column names, and each later
''' non-blank line becomes one row, filled from left to right.
''' </summary>
Public Class Rotinas

  Public Shared Function StringToDataTable(ByVal S As String, ByVal SeparadorColunas As String, ByVal SeparadorLinhas As String) As DataTable
    Dim Linhas() As String
    Dim Colunas() As String
    Dim DataCol As DataColumn
    Dim DataRow As DataRow
    Dim I, X, Y As Integer

    StringToDataTable = New DataTable()

    Linhas = S.Split(New String() {SeparadorLinhas}, StringSplitOptions.None)

    'cria um datatable com as colunas reais. Não muda caption nem tipo de dado.
    Colunas = Linhas(0).Split(SeparadorColunas)
    For I = 0 To Colunas.Length - 1
      DataCol = New DataColumn
      DataCol.ColumnName = Colunas(I)
      DataCol.Caption = Colunas(I)
      StringToDataTable.Columns.Add(DataCol)
    Next

    For I = 1 To Linhas.Length - 1
      If Linhas(I).TrimEnd = "" Then
        Continue For
      End If

      Colunas = Linhas(I).Split(SeparadorColunas)

      DataRow = StringToDataTable.NewRow

      ' Only as many fields as both the line and the header have are copied, so extra fields are
      ' dropped and missing ones stay DBNull.
      For Y = 0 To IIf(Colunas.Length - 1 < StringToDataTable.Columns.Count - 1, Colunas.Length - 1, StringToDataTable.Columns.Count - 1)
        DataRow(Y) = Colunas(Y)
      Next

      StringToDataTable.Rows.Add(DataRow)
    Next
  End Function

End Class
