Imports Xunit
Imports PribeVio

''' <summary>
''' xUnit makes a new instance for each test, so the constructor and Dispose wrap every test with
''' its own temporary folder and the pt-BR culture. Tables are built from nothing inside that folder
''' by NovaTabela or Conexao.
''' </summary>
Public Class PribeVioTests
  Implements IDisposable

  ''' <summary>
  ''' The GUID in the folder name keeps repeated or parallel runs from sharing files. Every .DAT,
  ''' .TXT and .INI file a test writes goes into this folder.
  ''' </summary>
  Private ReadOnly Pasta As String = IO.Path.Combine(IO.Path.GetTempPath(), "pribevio" & Guid.NewGuid().ToString("N"))

  Public Sub New()
    IO.Directory.CreateDirectory(Pasta)
    ' The clinic's machines run in Brazilian Portuguese: dates are read and written as dd/mm/yyyy.
    Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    ' The recursive delete removes every table and INI file after each test, so no test sees
    ' records another test left behind.
    IO.Directory.Delete(Pasta, True)
  End Sub

  ' PACIENTE-like table: Codigo (key 0, unique), Nome (key 1), Nascimento (reverse date), Valor.
  Private Shared Function DefPaciente() As BtrvTableDef
    ' The offsets run back to back: Codigo at bytes 0–3, Nome at 4–23, Nascimento at 24–31, Valor
    ' at 32–39 and Medico at 40–41, giving a 42-byte record. If one size changes, every later
    ' offset must shift with it.
    Dim Def As New BtrvTableDef
    Def.AddField("Codigo", TBtrieveFieldType.TInt32, 0, 4)
    Def.AddField("Nome", TBtrieveFieldType.TString, 4, 20)
    Def.AddField("Nascimento", TBtrieveFieldType.TReverseDate, 24, 8)
    Def.AddField("Valor", TBtrieveFieldType.TDouble, 32, 8)
    ' The seeded rows hold Medico 1 or 2, which are the doctor codes Conexao inserts into MEDICO
    ' for the joins.
    Def.AddField("Medico", TBtrieveFieldType.TInt16, 40, 2)
    ' IndexNumber selects indexes by these numbers: key 0 orders records by Codigo and key 1 by
    ' Nome.
    Def.AddIndex("Codigo", 0, "Codigo")
    Def.AddIndex("Nome", 1, "Nome")
    Return Def
  End Function

  Private Function NovaTabela(ByVal Nome As String) As String
    Dim Arquivo As String = IO.Path.Combine(Pasta, Nome)
    ' CreateTable returns 0 on success and leaves the file empty. The records are then added
    ' through a BtrvTable opened on that file.
    Assert.Equal(0, BtrvTableFile.BtrvFiles.CreateTable(Arquivo, DefPaciente(), 0))
    Dim T As New BtrvTable(Arquivo, DefPaciente())
    Assert.Equal(0, T.Open())
    ' The rows go in out of key order (3, 1, 2, 4), so reads that return 1, 2, 3, 4 show key order
    ' rather than insertion order. Codes 2 and 3 get doctor 1, and codes 1 and 4 get doctor 2. The
    ' dd/mm/yyyy date strings depend on the culture set in the constructor.
    For Each P In {New Object() {3, "CARLOS", "10/05/1980", 30.5, 1}, New Object() {1, "ANA", "01/02/1990", 10.0, 2},
                   New Object() {2, "BRUNO", "20/11/1975", 20.25, 1}, New Object() {4, "DANIELA", "15/07/2000", 40.0, 2}}
      T.AddNew()
      ' FieldValue(i) takes a field by its position in the definition, so each P must list its
      ' values as Codigo, Nome, Nascimento, Valor, Medico.
      For i As Integer = 0 To 4
        T.FieldValue(i) = P(i)
      Next
      Assert.Equal(0, T.Insert())
    Next
    ' The table is closed so the tests reopen the file themselves, either through another spelling
    ' of the path or through a connection.
    T.Close()
    Return Arquivo
  End Function

  <Fact>
  Public Sub RegistrosPelaBtrvTable()
    ' The path goes Windows-style (drive, backslashes, upper case), as the programs build it.
    Dim Arquivo As String = NovaTabela("paciente.dat")
    ' Open succeeds even though the file on disk has a lower-case name and no drive letter, so
    ' this spelling of the path is resolved to the existing file.
    Dim T As New BtrvTable("C:" & Arquivo.Replace("/", "\").Replace("paciente.dat", "PACIENTE.DAT"), DefPaciente())
    Assert.Equal(0, T.Open())
    Assert.Equal(4, T.NumberOfRecords)
    Dim Lidos As New List(Of Integer)
    ' The Do loop reads the current record before it moves and stops at the first nonzero MoveNext
    ' status, so all four records are collected and none is skipped.
    T.MoveFirst()
    Do
      Lidos.Add(T.FieldValue("Codigo"))
    Loop While T.MoveNext() = 0
    Assert.Equal({1, 2, 3, 4}, Lidos.ToArray())
    Assert.Equal(0, T.MoveLast())
    Assert.Equal(4, T.FieldValue("Codigo"))
    Assert.Equal(0, T.MovePrevious())
    Assert.Equal(3, T.FieldValue("Codigo"))
    ' Key 1 orders navigation by Nome. ANA sorts before BRUNO, CARLOS and DANIELA, so MoveFirst
    ' lands on ANA.
    T.IndexNumber = 1
    Assert.Equal(0, T.MoveFirst())
    Assert.Equal("ANA", T.FieldValue("Nome"))
    ' Switching back to key 0 makes Seek compare against Codigo.
    T.IndexNumber = 0
    Assert.Equal(0, T.Seek("=", 2))
    Assert.Equal("BRUNO", T.FieldValue("Nome"))
    ' The record was inserted with the string "20/11/1975" and reads back as a Date on 20
    ' November.
    Assert.Equal(New Date(1975, 11, 20), T.FieldValue("Nascimento"))
    Assert.Equal(20.25, T.FieldValue("Valor"))
    ' The position is saved here and restored after the seeks below, which move off this record.
    Dim Pos As Integer = T.Position
    ' With codes 1 to 4: ">" 2 gives the next greater code, 3; "<" 2 gives the next lower, 1; ">="
    ' 4 finds 4 exactly; "<=" 9 gives the greatest code not above 9, which is 4; "=" 9 finds
    ' nothing.
    Assert.Equal(0, T.Seek(">", 2))
    Assert.Equal(3, T.FieldValue("Codigo"))
    Assert.Equal(0, T.Seek("<", 2))
    Assert.Equal(1, T.FieldValue("Codigo"))
    Assert.Equal(0, T.Seek(">=", 4))
    Assert.Equal(4, T.FieldValue("Codigo"))
    Assert.Equal(0, T.Seek("<=", 9))
    Assert.Equal(4, T.FieldValue("Codigo"))
    Assert.Equal(BtrvTable.cBtrieveErroFimArquivo, T.Seek("=", 9))
    T.Position = Pos
    Assert.Equal("BRUNO", T.FieldValue("Nome"))
    ' Update, duplicate refused, delete.
    T.FieldValue("Nome") = "BRUNO ALVES"
    Assert.Equal(0, T.Update())
    T.AddNew()
    T.FieldValue("Codigo") = 2
    T.FieldValue("Nome") = "OUTRO"
    ' A second record with Codigo 2 is refused with status 5 instead of 0. The seek that follows
    ' shows the stored record still has its updated name.
    Assert.Equal(5, T.Insert())
    Assert.Equal(0, T.Seek("=", 2))
    Assert.Equal("BRUNO ALVES", T.FieldValue("Nome"))
    ' Delete removes the record the seek found, so code 2 is gone for the rest of this test.
    Assert.Equal(0, T.Delete())
    Assert.Equal(BtrvTable.cBtrieveErroFimArquivo, T.Seek("=", 2))
    ' A value that will not convert: nothing is inserted.
    T.AddNew()
    T.FieldValue("Codigo") = 9
    T.FieldValue("Valor") = "muito"
    ' The assignment of "muito" to the Double field did not throw. The failure shows up only here,
    ' at Insert, as -1.
    Assert.Equal(-1, T.Insert())
    Assert.Equal(BtrvTable.cBtrieveErroFimArquivo, T.Seek("=", 9))
    ' Range on the key (names as the definition stores them, upper case): 2..4 leaves 3 and 4.
    T.SetRange("CODIGO", 2, 4)
    Lidos.Clear()
    Assert.Equal(0, T.MoveFirst())
    Do
      Lidos.Add(T.FieldValue("Codigo"))
    Loop While T.MoveNext() = 0
    Assert.Equal({3, 4}, Lidos.ToArray())
    ' Only a maximum, below every record: MoveFirst finds none.
    T.SetRangeOff()
    T.SetMaxRange("CODIGO", 0)
    Assert.Equal(BtrvTable.cBtrieveErroChaveNaoEncontrada, T.MoveFirst())
    T.Close()
  End Sub

  ''' <summary>
  ''' Returns an open connection that holds the seeded PACIENTE table and a MEDICO table with
  ''' doctors 1 and 2; callers dispose it with Using. MEDICO is created empty and then filled by SQL
  ''' INSERTs, which run after Cn.Open and each report one affected row.
  ''' </summary>
  Private Function Conexao() As BtrvConnection
    Dim Medicos As String = IO.Path.Combine(Pasta, "MEDICO.DAT")
    Dim DefMedico As New BtrvTableDef
    ' CodMedico is an Int16 at bytes 0–1, the same type as PACIENTE's Medico field that the joins
    ' compare it with. A 10-byte name follows it.
    DefMedico.AddField("CodMedico", TBtrieveFieldType.TInt16, 0, 2)
    DefMedico.AddField("NomeMedico", TBtrieveFieldType.TString, 2, 10)
    DefMedico.AddIndex("CodMedico", 0, "CodMedico")
    Assert.Equal(0, BtrvTableFile.BtrvFiles.CreateTable(Medicos, DefMedico, 0))
    Dim Cn As New BtrvConnection()
    Cn.AddTable("PACIENTE", NovaTabela("PACIENTE.DAT"), DefPaciente())
    Cn.AddTable("MEDICO", Medicos, DefMedico)
    Cn.Open()
    Dim Cmd As New BtrvCommand("INSERT INTO MEDICO (CODMEDICO, NOMEMEDICO) VALUES (1, 'DR UM')", Cn)
    Assert.Equal(1, Cmd.ExecuteNonQuery())
    Cmd.CommandText = "INSERT INTO MEDICO (CODMEDICO, NOMEMEDICO) VALUES (2, 'DR DOIS')"
    Assert.Equal(1, Cmd.ExecuteNonQuery())
    Return Cn
  End Function

  ' Rows filled by BtrvDataAdapter, as "v1,v2;v1,v2".
  Private Shared Function Sel(ByVal Cn As BtrvConnection, ByVal SQL As String) As String
    ' An exception is rethrown with the SQL text in front, so a failing test shows which query
    ' broke. Values are formatted with InvariantCulture, so doubles print with a dot (20.25) and
    ' dates as month/day/year with the time, whatever the thread culture. An empty result gives an
    ' empty string.
    Dim Dt As New DataTable
    Try
      Call New BtrvDataAdapter(SQL, Cn).Fill(Dt)
    Catch ex As Exception
      Throw New Exception(SQL & ": " & ex.Message)
    End Try
    Return String.Join(";", Dt.Rows.Cast(Of DataRow).Select(Function(R) String.Join(",", R.ItemArray.Select(Function(V) Convert.ToString(V, Globalization.CultureInfo.InvariantCulture)))))
  End Function

  <Fact>
  Public Sub SelectPeloAdapterEReader()
    Using Cn As BtrvConnection = Conexao()
      ' Splitting on ";" counts the rows: four patients.
      Assert.Equal(4, Sel(Cn, "SELECT * FROM PACIENTE").Split(";"c).Length)
      Assert.Equal("BRUNO,20.25", Sel(Cn, "SELECT NOME, VALOR FROM PACIENTE WHERE CODIGO = 2"))
      Assert.Equal("3;4", Sel(Cn, "SELECT CODIGO FROM PACIENTE WHERE CODIGO > 2"))
      Assert.Equal("1", Sel(Cn, "SELECT CODIGO FROM PACIENTE WHERE CODIGO < 2"))
      Assert.Equal("1;2", Sel(Cn, "SELECT CODIGO FROM PACIENTE WHERE CODIGO <= 2"))
      Assert.Equal("2;3;4", Sel(Cn, "SELECT CODIGO FROM PACIENTE WHERE CODIGO >= 2"))
      Assert.Equal("1;3;4", Sel(Cn, "SELECT CODIGO FROM PACIENTE WHERE CODIGO <> 2"))
      Assert.Equal("DANIELA", Sel(Cn, "SELECT NOME FROM PACIENTE WHERE NOME LIKE 'DAN%'"))
      Assert.Equal("1;4", Sel(Cn, "SELECT CODIGO FROM PACIENTE WHERE NOME IN ('ANA','DANIELA')"))
      Assert.Equal("2;3", Sel(Cn, "SELECT CODIGO FROM PACIENTE WHERE CODIGO BETWEEN 2 AND 3"))
      ' Doctor 1 has CARLOS (30.5) and BRUNO (20.25). VALOR > 25 keeps only CARLOS, code 3.
      Assert.Equal("3", Sel(Cn, "SELECT CODIGO FROM PACIENTE WHERE MEDICO = 1 AND VALOR > 25"))
      Assert.Equal("1;4", Sel(Cn, "SELECT CODIGO FROM PACIENTE WHERE CODIGO = 1 OR NOME = 'DANIELA'"))
      ' TOP takes the first two rows in key order, 1 and 2, not the first row inserted, which was
      ' 3.
      Assert.Equal("1;2", Sel(Cn, "SELECT TOP 2 CODIGO FROM PACIENTE"))
      ' Worked through: 10 + 20.25 + 30.5 + 40 = 100.75, and 100.75 divided by 4 rows gives
      ' 25.1875. The maximum is 40 and the minimum 10.
      Assert.Equal("4,40,10,25.1875,100.75", Sel(Cn, "SELECT COUNT(CODIGO), MAX(VALOR), MIN(VALOR), AVG(VALOR), SUM(VALOR) FROM PACIENTE"))
      ' Criteria on a main table that is not the connection's first table (MEDICO came first).
      Assert.Equal("2,50.75", Sel(Cn, "SELECT COUNT(CODIGO), SUM(VALOR) FROM PACIENTE WHERE MEDICO = 1"))
      Assert.Equal("4", Sel(Cn, "SELECT COUNT(*) FROM PACIENTE"))
      ' The same aggregate twice through ExecuteScalar.
      Dim Contagem As New BtrvCommand("SELECT COUNT(CODIGO) FROM PACIENTE WHERE MEDICO = 1", Cn)
      ' Running the same command a second time must give 2 again, not a count carried over from
      ' the first run.
      Assert.Equal(2, CInt(Contagem.ExecuteScalar()))
      Assert.Equal(2, CInt(Contagem.ExecuteScalar()))
      ' Descending on Nome reverses the key 1 order.
      Assert.Equal("DANIELA;CARLOS;BRUNO;ANA", Sel(Cn, "SELECT NOME FROM PACIENTE ORDER BY NOME DESC"))
      ' ANA has doctor 2 and BRUNO has doctor 1, so each name pairs with that doctor's name.
      Assert.Equal("ANA,DR DOIS;BRUNO,DR UM", Sel(Cn, "SELECT PACIENTE.NOME, MEDICO.NOMEMEDICO FROM PACIENTE JOIN MEDICO ON PACIENTE.MEDICO = MEDICO.CODMEDICO WHERE PACIENTE.CODIGO <= 2"))
      ' Criteria on both tables of a join; "*" gives the main table's fields.
      Assert.Equal("BRUNO", Sel(Cn, "SELECT PACIENTE.NOME FROM PACIENTE JOIN MEDICO ON PACIENTE.MEDICO = MEDICO.CODMEDICO WHERE MEDICO.NOMEMEDICO = 'DR UM' AND PACIENTE.VALOR < 25"))
      ' The row has five values, the PACIENTE fields only, with none from MEDICO. The date is
      ' Sel's invariant rendering of 20/11/1975.
      Assert.Equal("2,BRUNO,11/20/1975 00:00:00,20.25,1", Sel(Cn, "SELECT * FROM PACIENTE JOIN MEDICO ON PACIENTE.MEDICO = MEDICO.CODMEDICO WHERE PACIENTE.CODIGO = 2"))
      Dim Nomes As New List(Of String)
      ' VALOR >= 20 drops ANA (10), and the other three come in key order.
      Using Leitor As IDataReader = New BtrvCommand("SELECT NOME FROM PACIENTE WHERE VALOR >= 20", Cn).ExecuteReader()
        ' A name in another case than the upper-case one held, as the string indexer takes it.
        Assert.Equal(0, Leitor.GetOrdinal("Nome"))
        While Leitor.Read()
          Nomes.Add(Leitor.GetString(0))
        End While
      End Using
      Assert.Equal({"BRUNO", "CARLOS", "DANIELA"}, Nomes.ToArray())
    End Using
  End Sub

  <Fact>
  Public Sub SelectDescNaChaveComValoresIguais()
    ' DESC walks the key range backward from its last record: all three equal names come, last first.
    Using Cn As BtrvConnection = Conexao()
      ' All three inserts of the same name succeed, so key 1 accepts duplicates.
      For Codigo As Integer = 5 To 7
        Assert.Equal(1, New BtrvCommand("INSERT INTO PACIENTE (CODIGO, NOME) VALUES (" & Codigo & ", 'EDUARDO')", Cn).ExecuteNonQuery())
      Next
      Assert.Equal("7;6;5", Sel(Cn, "SELECT CODIGO FROM PACIENTE WHERE NOME = 'EDUARDO' ORDER BY NOME DESC"))
    End Using
  End Sub

  <Fact>
  Public Sub InsertUpdateDeletePeloCommand()
    Using Cn As BtrvConnection = Conexao()
      ' MEDICO is left out of the field list, so the new record holds 0 there, and the UPDATE
      ' below depends on that.
      Dim Cmd As New BtrvCommand("INSERT INTO PACIENTE (CODIGO, NOME, VALOR) VALUES (5, 'EDUARDO', 50)", Cn)
      Assert.Equal(1, Cmd.ExecuteNonQuery())
      Cmd.CommandText = "INSERT INTO PACIENTE (CODIGO, NOME) VALUES (5, 'REPETIDO')"
      ' Through a command a duplicate key throws an exception, whereas BtrvTable.Insert returned a
      ' status.
      Assert.ThrowsAny(Of Exception)(Sub() Cmd.ExecuteNonQuery())
      ' MEDICO is no key, so every record is read and the WHERE picks them.
      Cmd.CommandText = "UPDATE PACIENTE SET VALOR = 99, NOME = 'EDU' WHERE MEDICO = 0"
      ' Only code 5 has MEDICO 0, so one row changes.
      Assert.Equal(1, Cmd.ExecuteNonQuery())
      Cmd.CommandText = "DELETE FROM PACIENTE WHERE MEDICO = 1"
      ' Codes 2 and 3 both have doctor 1.
      Assert.Equal(2, Cmd.ExecuteNonQuery())
      ' What remains is codes 1 and 4, untouched, and code 5 with the UPDATE's values. The values
      ' 10 and 40 print without decimals under invariant formatting.
      Assert.Equal("1,ANA,10;4,DANIELA,40;5,EDU,99", Sel(Cn, "SELECT CODIGO, NOME, VALOR FROM PACIENTE"))
    End Using
  End Sub

  <Fact>
  Public Sub InsertComListaDeCamposNaoLevaORegistroLido()
    Using Cn As BtrvConnection = Conexao()
      ' This SELECT leaves CARLOS (doctor 1, value 30.5) as the last record read. The INSERT below
      ' must not take its unlisted fields from that record.
      Assert.Equal("CARLOS,30.5", Sel(Cn, "SELECT NOME, VALOR FROM PACIENTE WHERE CODIGO = 3"))
      Assert.Equal(1, New BtrvCommand("INSERT INTO PACIENTE (CODIGO, NOME) VALUES (6, 'FABIO')", Cn).ExecuteNonQuery())
      ' The blank date reads as Date.MinValue.
      Assert.Equal("6,FABIO,01/01/0001 00:00:00,0,0", Sel(Cn, "SELECT * FROM PACIENTE WHERE CODIGO = 6"))
    End Using
  End Sub

  ' An entity of the caller's own for DataLayer: columns of PACIENTE and a relation to MEDICO.
  Public Class PacienteEntidade
    Inherits dbEntidade
    <dbAttribute("Codigo", "Código", True)> Public Property Codigo As Integer
    Public Property Nome As String
    Public Property Medico As Short
    Public Property Valor As Double
    Public Property Nascimento As Date
    ''' <summary>
    ''' The relation ties this entity's Medico value to CodMedico in MEDICO, and GetChieldObject
    ''' uses it to fill DadosMedico.
    ''' </summary>
    <dbRelation("Medico", "CodMedico", "MEDICO")> Public Property DadosMedico As MedicoEntidade
  End Class

  Public Class MedicoEntidade
    Inherits dbEntidade
    Public Property CodMedico As Short
    Public Property NomeMedico As String
  End Class

  <Fact>
  Public Sub EntidadeComRelacaoPeloDataLayer()
    Using Cn As BtrvConnection = Conexao()
      ' DataLayer.Connection is shared, so every DataLayer call below goes through this test's
      ' connection.
      DataLayer.Connection = Cn
      ' Under pt-BR the decimal is written with a comma.
      Dim Novo As New PacienteEntidade With {.Codigo = 6, .Nome = "FABIO", .Medico = 1, .Valor = 20.25, .Nascimento = New Date(1980, 5, 10)}
      ' Save inserts code 6 into PACIENTE. Update then rewrites that record with the new name,
      ' doctor and value.
      Novo.Save("PACIENTE")
      Novo.Nome = "FABIO LIMA"
      Novo.Medico = 2
      Novo.Valor = 30.5
      DataLayer.Update(Novo, "PACIENTE")
      ' The criteria string works as a WHERE expression. The result is a collection of entities of
      ' the given type, and (0) takes the only match.
      Dim Lido As PacienteEntidade = DataLayer.ExecuteQuery("CODIGO = 6", "PACIENTE", GetType(PacienteEntidade))(0)
      Assert.Equal("FABIO LIMA", Lido.Nome)
      ' 30.5 reads back exactly, so the comma form is read back as the same number.
      Assert.Equal(30.5, Lido.Valor)
      Assert.Equal(New Date(1980, 5, 10), Lido.Nascimento)
      ' A stored entity's place in the collection the query gives.
      Dim Todos As dbCollection = DataLayer.ExecuteQuery("", "PACIENTE", GetType(PacienteEntidade))
      Assert.Equal(2, Todos.IndexOf(Todos(2)))
      ' This returns True once DadosMedico is loaded. After the Update the doctor is 2, hence DR
      ' DOIS.
      Assert.True(Lido.GetChieldObject("DadosMedico"))
      Assert.Equal("DR DOIS", Lido.DadosMedico.NomeMedico)
    End Using
  End Sub

  <Fact>
  Public Sub DataControlPercorreOSelectNoFormulario()
    Using Cn As BtrvConnection = Conexao()
      ' Tela.Na runs the function on the shared UI thread and hands back its list. The form and
      ' the DataControl are created and disposed on that thread.
      Dim Nomes As List(Of String) = Tela.Na(Function()
                                               Using F As New Windows.Forms.Form
                                                 Dim Dc As New DataControl With {.SQL = "SELECT NOME FROM PACIENTE", .Form = F, .cn = Cn}
                                                 ' Activating the control runs the SQL and fills
                                                 ' Dc.Tables(0).
                                                 Dc.Active = True
                                                 ' The current row is read through the form's
                                                 ' BindingContext for that table, so MoveNext and
                                                 ' MovePrev must move that binding position: ANA,
                                                 ' then BRUNO, then back to ANA.
                                                 Dim Atual = Function() CStr(Dc.Tables(0).Rows(F.BindingContext(Dc.Tables(0)).Position)("NOME"))
                                                 Dim Lidos As New List(Of String) From {Atual()}
                                                 Dc.MoveNext()
                                                 Lidos.Add(Atual())
                                                 Dc.MovePrev()
                                                 Lidos.Add(Atual())
                                                 Return Lidos
                                               End Using
                                             End Function)
      Assert.Equal({"ANA", "BRUNO", "ANA"}, Nomes.ToArray())
    End Using
  End Sub

  <Fact>
  Public Sub TabelaEmMemoriaDeTextoDelimitado()
    Dim Arquivo As String = IO.Path.Combine(Pasta, "CIDADES.TXT")
    ' A blank line sits among the rows, and loading must still give both queries below their rows.
    IO.File.WriteAllLines(Arquivo, {"3;UBERLANDIA;MG", "1;CAMPINAS;SP", "", "2;SALVADOR;BA"})
    Dim Cidades As New CALROLIAMemoryTable
    ' Loaded on demand, at the first Open, as the program's lists are.
    Cidades.ReadTextFile(Arquivo, "CODIGO,NOME,UF", ";", True, False)
    Cidades.AddIndex("Codigo", 0, "CODIGO")
    Using Cn As New BtrvConnection()
      Cn.AddMemoryTable("CIDADE", Cidades)
      Cn.Open()
      ' The rows come back in file order, 3 before 2. Comparing the codes against the quoted '2'
      ' keeps 2 and 3 and drops 1.
      Assert.Equal("3,UBERLANDIA;2,SALVADOR", Sel(Cn, "SELECT CODIGO, NOME FROM CIDADE WHERE CODIGO >= '2'"))
      Assert.Equal("SP", Sel(Cn, "SELECT UF FROM CIDADE WHERE NOME = 'CAMPINAS'"))
    End Using
    ' Seeks on a number key and a date key, in the pt-BR culture
    Dim Precos As New CALROLIAMemoryTable
    Precos.Columns.Add("VALOR", GetType(Double))
    Precos.Columns.Add("DATA", GetType(Date))
    Precos.Rows.Add(20.25, New Date(2023, 1, 2))
    Precos.Rows.Add(10.5, New Date(2024, 12, 25))
    Precos.AddIndex("Valor", 0, "VALOR")
    Precos.AddIndex("Data", 1, "DATA")
    Precos.Open()
    ' Index 0 is VALOR, so Seek takes a Double, and 10.5 finds the second row.
    Assert.Equal(0, Precos.Seek("=", 10.5))
    Assert.Equal(New Date(2024, 12, 25), Precos.FieldValue("DATA"))
    ' Index 1 is DATA. Seeking the Date value finds the first row, whose VALOR is 20.25.
    Precos.IndexNumber = 1
    Assert.Equal(0, Precos.Seek("=", New Date(2023, 1, 2)))
    Assert.Equal(20.25, Precos.FieldValue("VALOR"))
  End Sub

  <Fact>
  Public Sub UIniLeEGravaIni()
    ' Written Windows-style: backslashes, another letter case than on disk.
    IO.File.WriteAllText(IO.Path.Combine(Pasta, "doctors.ini"), "[Medicos]" & vbCrLf & "Ana = Ana Souza,12,F" & vbCrLf & "[Sistema]" & vbCrLf & "Pasta=C:\DOCTORS" & vbCrLf)
    Dim Ini As String = Pasta.Replace("/", "\") & "\DOCTORS.INI"
    ' Section and key match regardless of case, and the spaces around "=" are dropped from the
    ' value.
    Assert.Equal("Ana Souza,12,F", ZenleTro.UIni.INIRead(Ini, "MEDICOS", "ana"))
    ' A missing key returns the given default.
    Assert.Equal("nada", ZenleTro.UIni.INIRead(Ini, "Medicos", "Bruno", "nada"))
    ZenleTro.UIni.INIWrite(Ini, "Medicos", "Bruno", "Bruno Lima,13,M")
    ' "PASTA" replaces the existing "Pasta" value instead of adding a second key, as the later
    ' read of "Pasta" shows.
    ZenleTro.UIni.INIWrite(Ini, "Sistema", "PASTA", "D:\CLINICA")
    ' Writing to a section that does not exist creates it, and the accented value reads back
    ' unchanged.
    ZenleTro.UIni.INIWrite(Ini, "Nova", "Chave", "José")
    ' Without a key, the read returns the section's key names, each followed by a null character,
    ' with the new key last.
    Assert.Equal("Ana" & vbNullChar & "Bruno" & vbNullChar, ZenleTro.UIni.INIRead(Ini, "Medicos"))
    Assert.Equal("D:\CLINICA", ZenleTro.UIni.INIRead(Ini, "Sistema", "Pasta"))
    Assert.Equal("José", ZenleTro.UIni.INIRead(Ini, "NOVA", "CHAVE"))
    ZenleTro.UIni.INIDelete(Ini, "Medicos", "Ana")
    ' After INIDelete the key is gone, so reading it with no default gives "".
    Assert.Equal("", ZenleTro.UIni.INIRead(Ini, "Medicos", "Ana"))
    ' win.ini lives in the folder WINDIR names.
    IO.File.WriteAllText(IO.Path.Combine(Pasta, "win.ini"), "[Windows]" & vbCrLf & "Device=PDF,winspool,Ne00:" & vbCrLf)
    ' The old WINDIR is saved and restored in Finally, because the variable belongs to the whole
    ' process.
    Dim WinDir As String = Environment.GetEnvironmentVariable("WINDIR")
    Environment.SetEnvironmentVariable("WINDIR", Pasta)
    Try
      ' Section and key given in lower case still match [Windows] and Device.
      Assert.Equal("PDF,winspool,Ne00:", ZenleTro.UIni.WinINIRead("windows", "device", ""))
    Finally
      Environment.SetEnvironmentVariable("WINDIR", WinDir)
    End Try
  End Sub
End Class
