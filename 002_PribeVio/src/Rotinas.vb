''' <summary>
''' Converts delimited text into a DataTable: lines are cut on the row separator, the first line
''' names the columns, and each later line that is not blank becomes a row.
''' </summary>
Public Class Rotinas

#Region " Converte string CSVData em Datatable "
    Public Shared Function StringToDataTable(ByVal S As String, ByVal SeparadorColunas As String, ByVal SeparadorLinhas As String) As System.Data.DataTable
        Dim CSVdata As String() = S.Split(New String() {SeparadorLinhas}, StringSplitOptions.None)
        ' CChar keeps only the first character of the column separator, whereas the row separator
        ' is matched as a whole string.
        Dim headings As String() = CSVdata(0).Split(CChar(SeparadorColunas))


        Dim Tabela As New DataTable

        For I As Integer = 0 To headings.Length - 1
            Dim newcol As New DataColumn
            newcol.ColumnName = headings(I)
            newcol.Caption = headings(I)
            Tabela.Columns.Add(newcol)

        Next

        For counter As Integer = 1 To CSVdata.Length - 1
            If CSVdata(counter).TrimEnd() <> "" Then
                Dim carras As String() = CSVdata(counter).Split(CChar(SeparadorColunas))
                Dim newrow As DataRow = Tabela.NewRow

                ' The loop stops at the shorter of fields and columns: with 3 columns, "a;b"
                ' leaves the third column DBNull and "a;b;c;d" drops d.
                For counter1 As Integer = 0 To CInt(IIf(carras.Length - 1 < Tabela.Columns.Count - 1, carras.Length - 1, Tabela.Columns.Count - 1))
                    newrow(counter1) = carras(counter1)
                Next

                Tabela.Rows.Add(newrow)
            End If

        Next

        Return Tabela
    End Function
#End Region

End Class
