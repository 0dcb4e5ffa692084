Imports System.Xml
Imports System.Xml.Schema
Imports System.IO

Module Principal

    Dim reader As XmlTextReader = Nothing
    Dim vreader As XmlValidatingReader = Nothing
    ''' <summary>
    ''' Set to False when a file yields an error, and reset to True at the start of each file.
    ''' </summary>
    Private m_success As Boolean = True
    ''' <summary>
    ''' Holds the errors of the file being checked, each as message, tab, line, tab, column. It must
    ''' be assigned before ValidarXML runs.
    ''' </summary>
    Dim ListaErros As ArrayList
    ''' <summary>
    ''' Collects schema load failures once during loading. ValidarXML copies them into every file's
    ''' error list.
    ''' </summary>
    Dim ErrosSchema As New ArrayList

    Sub Main()

        Dim CaminhoXML As String
        Dim CaminhoXSD As String
        Dim VersaoTISS As String

        ' With fewer than two arguments nothing happens. For example, the arguments C:\xsd C:\xml
        ' run with version 3_02_00.
        If My.Application.CommandLineArgs.Count() >= 2 Then
            CaminhoXSD = My.Application.CommandLineArgs.Item(0)
            CaminhoXML = My.Application.CommandLineArgs.Item(1)
            If My.Application.CommandLineArgs.Count() >= 3 then
                VersaoTISS = My.Application.CommandLineArgs.Item(2)
            Else
                VersaoTISS = "3_02_00"
            End if

            Validar(CaminhoXSD, CaminhoXML, VersaoTISS)
        End If

    End Sub

    Private Sub Validar(ByVal CaminhoXSD As String, ByVal CaminhoXML As String, ByVal VersaoTISS As String)

        Dim xsc As System.Xml.Schema.XmlSchemaCollection = New System.Xml.Schema.XmlSchemaCollection
        Dim nomearquivo As String

        ' Dir returns an empty string when Validar.inf is absent from the schema folder, and then
        ' the fixed schema names are used.
        nomeArquivo = Dir(CaminhoXSD & "\Validar.inf")
        If nomeArquivo <> "" then
            InserirSchemasArquivo(xsc, CaminhoXSD, CaminhoXSD & "\validar.inf", VersaoTISS)
        Else
            InserirSchemasPadrao(xsc, CaminhoXSD, VersaoTISS)
        End If

        Try
            ' Any exception while clearing old .ERR files is swallowed, so validation still runs.
            For Each arquivoErro As String In My.Computer.FileSystem.GetFiles(CaminhoXML, FileIO.SearchOption.SearchTopLevelOnly, "*.ERR")
                My.Computer.FileSystem.DeleteFile(arquivoErro)
            Next
        Catch
        End Try

        ' A path containing a dot that is not a folder is taken as one file, any other path as a
        ' folder whose *.xml files are each checked.
        If CaminhoXML.IndexOf(".") <> -1 AndAlso Not Directory.Exists(CaminhoXML) then
            ListaErros = New ArrayList()
            ' File.Delete does nothing when the file is not there.
            File.Delete(CaminhoXML.Substring(0, CaminhoXML.LastIndexOf(".")) & ".ERR")
            ValidarXML(CaminhoXML, xsc)
            If ListaErros.Count > 0 Then
                GravaArquivoErros(CaminhoXML, "")
            End If
        Else
            Try
                ' Dir with a pattern starts the listing and Dir() with no argument returns the
                ' next match, or an empty string once none are left.
                nomeArquivo = Dir(CaminhoXML & "\*.xml")
                Do Until nomeArquivo = ""
                    ' A fresh list per file keeps errors from carrying over to the next file.
                    ListaErros = New ArrayList()
                    ValidarXML(CaminhoXML & "\" & nomeArquivo, xsc)
                    If ListaErros.Count > 0 Then
                        GravaArquivoErros(CaminhoXML, nomeArquivo)
                    End If
                    nomeArquivo = Dir()
                Loop

            Catch
            End Try
        End If

    End Sub

    Private Sub InserirSchemasArquivo(ByVal xsc As System.Xml.Schema.XmlSchemaCollection, ByVal CaminhoXSD As String, ByVal ArquivoINF As String, ByVal VersaoTISS As String)

        Dim fileReader As String
        Dim arr As String()
        Dim i As Integer
        Dim StreamReader As StreamReader
        StreamReader = New StreamReader(ArquivoINF)
        fileReader = StreamReader.ReadToEnd
        StreamReader.Close()

        ' Splitting on carriage return alone leaves any line feed at the start of the next item,
        ' and Trim removes it. Blank lines are skipped, and each line names a file in the schema
        ' folder.
        arr = fileReader.Split(ChrW(13))
        For i = 0 To arr.GetUpperBound(0)
            If arr(i).Trim <> "" Then
                InserirSchema(xsc, CaminhoXSD & "\" & arr(i).Trim)
            End If
        Next i
    End Sub

    Private Sub InserirSchemasPadrao(ByVal xsc As System.Xml.Schema.XmlSchemaCollection, ByVal CaminhoXSD As String, ByVal VersaoTISS As String)

        Try
            InserirSchema(xsc, CaminhoXSD & "\xmldsig-core-Schema.xsd")
            InserirSchema(xsc, CaminhoXSD & "\tissAssinaturaDigital_v1.01.xsd")
            ' With VersaoTISS "3_02_00" this becomes tissSimpleTypesV3_02_00.xsd.
            InserirSchema(xsc, CaminhoXSD & "\tissSimpleTypesV" & VersaoTISS & ".xsd")
            InserirSchema(xsc, CaminhoXSD & "\tissComplexTypesV" & VersaoTISS & ".xsd")
            InserirSchema(xsc, CaminhoXSD & "\tissGuiasV" & VersaoTISS & ".xsd")
            InserirSchema(xsc, CaminhoXSD & "\tissV" & VersaoTISS & ".xsd")
        Catch
        End Try
    End Sub

    Private Sub InserirSchema(ByVal xsc As System.Xml.Schema.XmlSchemaCollection, ByVal CaminhoXSD As String)

        Dim NomeArquivo As String
        Try
            ' A missing file is skipped and no error is recorded for it. Passing Nothing as the
            ' namespace makes Add take the schema's own targetNamespace.
            NomeArquivo = Dir(CaminhoXSD)
            If NomeArquivo <> "" then
                xsc.Add(Nothing, CaminhoXSD)
            End If

        Catch e As Exception
            ' Line and column are 0 so the entry has the same tab-separated layout as validation
            ' errors.
            ErrosSchema.Add(CaminhoXSD & ": " & e.Message & Chr(9) & "0" & Chr(9) & "0")
        End Try
    End Sub

    Private Sub GravaArquivoErros(ByVal CaminhoXML As String, ByVal Arquivo As String)

        Dim arquivoSaida As Integer
        Dim i As Integer
        Dim x As Integer

        ' In folder mode "a.xml" becomes "a.ERR" inside CaminhoXML. In single-file mode
        ' "C:\x\a.xml" becomes "C:\x\a.ERR".
        If Arquivo <> "" then
            x = Arquivo.LastIndexOf(".")
            Arquivo = Arquivo.Substring(0, x) & ".ERR"
        Else
            x = CaminhoXML.LastIndexOf(".")
            CaminhoXML = CaminhoXML.Substring(0, x) & ".ERR"
        End If

        Try
            ' Output mode replaces any existing file of that name.
            arquivoSaida = FreeFile()

            If Arquivo <> "" then
                FileOpen(arquivoSaida, CaminhoXML & "\" & Arquivo, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
            Else
                FileOpen(arquivoSaida, CaminhoXML, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
            End If

            For i = 0 To ListaErros.Count - 1
                ' Writes one line per error, with the schema namespace prefix removed from the
                ' message.
                PrintLine(arquivoSaida, ListaErros(i).ToString().Replace("http://www.ans.gov.br/padroes/tiss/schemas:", ""))
            Next

        Catch e As Exception
            Console.Error.WriteLine(e.Message)
        Finally
            FileClose(arquivoSaida)
        End Try

    End Sub

    Private Sub ValidarXML(ByVal filename As String, ByVal xsc As System.Xml.Schema.XmlSchemaCollection)
        m_success = True
        ' Schema load errors come first. If any exist, every checked file gets a .ERR file.
        ListaErros.AddRange(ErrosSchema)
        reader = New XmlTextReader(filename)
        vreader = New XmlValidatingReader(reader)
        vreader.Schemas.Add(xsc)
        ' With a handler attached, schema violations are reported through ValidationCallBack
        ' instead of thrown, so reading goes on past them.
        AddHandler vreader.ValidationEventHandler, AddressOf ValidationCallBack
        Try
            ' Reading to the end drives validation, which is why the loop body is empty. Malformed
            ' XML raises XmlException, which stops the file and is recorded with its position.
            Do
            Loop While vreader.Read()
        Catch e As XmlException
            m_success = False
            ListaErros.Add(e.Message & Chr(9) & e.LineNumber.ToString() & Chr(9) & e.LinePosition.ToString())
        Finally
            vreader.Close()
        End Try
    End Sub

    Private Sub ValidationCallBack(ByVal sender As Object, ByVal args As ValidationEventArgs)
        m_success = False
        ' Adds one entry per violation, using the position carried by the event's exception.
        ListaErros.Add(args.Message & Chr(9) & args.Exception.LineNumber().ToString() & Chr(9) & args.Exception.LinePosition().ToString())
    End Sub

End Module
