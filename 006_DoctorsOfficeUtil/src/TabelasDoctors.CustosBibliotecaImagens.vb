' Each shared function builds a new BtrvTableDef for one Btrieve record layout and returns it. The
' definition sets a default table name and a default file name, adds fields at fixed byte offsets
' with fixed widths, and adds numbered indexes over those fields. The functions share no state,
' and each call creates a fresh definition, so a caller may change what it gets back without
' affecting other callers. In every layout each field starts exactly where the previous one ends,
' so the record length is the last field's offset plus its size. Index numbers start at 0 and rise
' by one within each table.
Imports PribeVio

Partial Public Class TabelasDoctors

  ''' <summary>
  ''' Builds one record per procedure code: 50 slots of material code plus quantity, then 20 slots
  ''' of fee code plus quantity. Each slot takes 6 bytes, a 2-byte Integer code followed by a 4-byte
  ''' Real quantity. Material slot n starts at 2 + (n-1)*6, so slot 50 starts at 2+49*6=296, its
  ''' quantity sits at 298, and the slot ends at 302.
  ''' </summary>
  Public Shared Function CustosAdicionais() As BtrvTableDef
    Dim tabela As New BtrvTableDef
    tabela.DefaultTableName = "CUSTOS"
    tabela.DefaultFileName = "CUSTOS.DAT"
    ' Define os campos
    tabela.AddField("CodProcedimento", TBtrieveFieldType.Integer, 0, 2)
    ' The slots have no count field, so the layout alone does not show which slots are in use.
    ' Every slot's offset is fixed, so resizing or inserting a slot would move all later offsets,
    ' and the definition would no longer match records already stored in this layout.
    tabela.AddField("CodigoMatMed1", TBtrieveFieldType.Integer, 2, 2)
    tabela.AddField("QntMatMed1", TBtrieveFieldType.Real, 4, 4)
    tabela.AddField("CodigoMatMed2", TBtrieveFieldType.Integer, 8, 2)
    tabela.AddField("QntMatMed2", TBtrieveFieldType.Real, 10, 4)
    tabela.AddField("CodigoMatMed3", TBtrieveFieldType.Integer, 14, 2)
    tabela.AddField("QntMatMed3", TBtrieveFieldType.Real, 16, 4)
    tabela.AddField("CodigoMatMed4", TBtrieveFieldType.Integer, 20, 2)
    tabela.AddField("QntMatMed4", TBtrieveFieldType.Real, 22, 4)
    tabela.AddField("CodigoMatMed5", TBtrieveFieldType.Integer, 26, 2)
    tabela.AddField("QntMatMed5", TBtrieveFieldType.Real, 28, 4)
    tabela.AddField("CodigoMatMed6", TBtrieveFieldType.Integer, 32, 2)
    tabela.AddField("QntMatMed6", TBtrieveFieldType.Real, 34, 4)
    tabela.AddField("CodigoMatMed7", TBtrieveFieldType.Integer, 38, 2)
    tabela.AddField("QntMatMed7", TBtrieveFieldType.Real, 40, 4)
    tabela.AddField("CodigoMatMed8", TBtrieveFieldType.Integer, 44, 2)
    tabela.AddField("QntMatMed8", TBtrieveFieldType.Real, 46, 4)
    tabela.AddField("CodigoMatMed9", TBtrieveFieldType.Integer, 50, 2)
    tabela.AddField("QntMatMed9", TBtrieveFieldType.Real, 52, 4)
    tabela.AddField("CodigoMatMed10", TBtrieveFieldType.Integer, 56, 2)
    tabela.AddField("QntMatMed10", TBtrieveFieldType.Real, 58, 4)
    tabela.AddField("CodigoMatMed11", TBtrieveFieldType.Integer, 62, 2)
    tabela.AddField("QntMatMed11", TBtrieveFieldType.Real, 64, 4)
    tabela.AddField("CodigoMatMed12", TBtrieveFieldType.Integer, 68, 2)
    tabela.AddField("QntMatMed12", TBtrieveFieldType.Real, 70, 4)
    tabela.AddField("CodigoMatMed13", TBtrieveFieldType.Integer, 74, 2)
    tabela.AddField("QntMatMed13", TBtrieveFieldType.Real, 76, 4)
    tabela.AddField("CodigoMatMed14", TBtrieveFieldType.Integer, 80, 2)
    tabela.AddField("QntMatMed14", TBtrieveFieldType.Real, 82, 4)
    tabela.AddField("CodigoMatMed15", TBtrieveFieldType.Integer, 86, 2)
    tabela.AddField("QntMatMed15", TBtrieveFieldType.Real, 88, 4)
    tabela.AddField("CodigoMatMed16", TBtrieveFieldType.Integer, 92, 2)
    tabela.AddField("QntMatMed16", TBtrieveFieldType.Real, 94, 4)
    tabela.AddField("CodigoMatMed17", TBtrieveFieldType.Integer, 98, 2)
    tabela.AddField("QntMatMed17", TBtrieveFieldType.Real, 100, 4)
    tabela.AddField("CodigoMatMed18", TBtrieveFieldType.Integer, 104, 2)
    tabela.AddField("QntMatMed18", TBtrieveFieldType.Real, 106, 4)
    tabela.AddField("CodigoMatMed19", TBtrieveFieldType.Integer, 110, 2)
    tabela.AddField("QntMatMed19", TBtrieveFieldType.Real, 112, 4)
    tabela.AddField("CodigoMatMed20", TBtrieveFieldType.Integer, 116, 2)
    tabela.AddField("QntMatMed20", TBtrieveFieldType.Real, 118, 4)
    tabela.AddField("CodigoMatMed21", TBtrieveFieldType.Integer, 122, 2)
    tabela.AddField("QntMatMed21", TBtrieveFieldType.Real, 124, 4)
    tabela.AddField("CodigoMatMed22", TBtrieveFieldType.Integer, 128, 2)
    tabela.AddField("QntMatMed22", TBtrieveFieldType.Real, 130, 4)
    tabela.AddField("CodigoMatMed23", TBtrieveFieldType.Integer, 134, 2)
    tabela.AddField("QntMatMed23", TBtrieveFieldType.Real, 136, 4)
    tabela.AddField("CodigoMatMed24", TBtrieveFieldType.Integer, 140, 2)
    tabela.AddField("QntMatMed24", TBtrieveFieldType.Real, 142, 4)
    tabela.AddField("CodigoMatMed25", TBtrieveFieldType.Integer, 146, 2)
    tabela.AddField("QntMatMed25", TBtrieveFieldType.Real, 148, 4)
    tabela.AddField("CodigoMatMed26", TBtrieveFieldType.Integer, 152, 2)
    tabela.AddField("QntMatMed26", TBtrieveFieldType.Real, 154, 4)
    tabela.AddField("CodigoMatMed27", TBtrieveFieldType.Integer, 158, 2)
    tabela.AddField("QntMatMed27", TBtrieveFieldType.Real, 160, 4)
    tabela.AddField("CodigoMatMed28", TBtrieveFieldType.Integer, 164, 2)
    tabela.AddField("QntMatMed28", TBtrieveFieldType.Real, 166, 4)
    tabela.AddField("CodigoMatMed29", TBtrieveFieldType.Integer, 170, 2)
    tabela.AddField("QntMatMed29", TBtrieveFieldType.Real, 172, 4)
    tabela.AddField("CodigoMatMed30", TBtrieveFieldType.Integer, 176, 2)
    tabela.AddField("QntMatMed30", TBtrieveFieldType.Real, 178, 4)
    tabela.AddField("CodigoMatMed31", TBtrieveFieldType.Integer, 182, 2)
    tabela.AddField("QntMatMed31", TBtrieveFieldType.Real, 184, 4)
    tabela.AddField("CodigoMatMed32", TBtrieveFieldType.Integer, 188, 2)
    tabela.AddField("QntMatMed32", TBtrieveFieldType.Real, 190, 4)
    tabela.AddField("CodigoMatMed33", TBtrieveFieldType.Integer, 194, 2)
    tabela.AddField("QntMatMed33", TBtrieveFieldType.Real, 196, 4)
    tabela.AddField("CodigoMatMed34", TBtrieveFieldType.Integer, 200, 2)
    tabela.AddField("QntMatMed34", TBtrieveFieldType.Real, 202, 4)
    tabela.AddField("CodigoMatMed35", TBtrieveFieldType.Integer, 206, 2)
    tabela.AddField("QntMatMed35", TBtrieveFieldType.Real, 208, 4)
    tabela.AddField("CodigoMatMed36", TBtrieveFieldType.Integer, 212, 2)
    tabela.AddField("QntMatMed36", TBtrieveFieldType.Real, 214, 4)
    tabela.AddField("CodigoMatMed37", TBtrieveFieldType.Integer, 218, 2)
    tabela.AddField("QntMatMed37", TBtrieveFieldType.Real, 220, 4)
    tabela.AddField("CodigoMatMed38", TBtrieveFieldType.Integer, 224, 2)
    tabela.AddField("QntMatMed38", TBtrieveFieldType.Real, 226, 4)
    tabela.AddField("CodigoMatMed39", TBtrieveFieldType.Integer, 230, 2)
    tabela.AddField("QntMatMed39", TBtrieveFieldType.Real, 232, 4)
    tabela.AddField("CodigoMatMed40", TBtrieveFieldType.Integer, 236, 2)
    tabela.AddField("QntMatMed40", TBtrieveFieldType.Real, 238, 4)
    tabela.AddField("CodigoMatMed41", TBtrieveFieldType.Integer, 242, 2)
    tabela.AddField("QntMatMed41", TBtrieveFieldType.Real, 244, 4)
    tabela.AddField("CodigoMatMed42", TBtrieveFieldType.Integer, 248, 2)
    tabela.AddField("QntMatMed42", TBtrieveFieldType.Real, 250, 4)
    tabela.AddField("CodigoMatMed43", TBtrieveFieldType.Integer, 254, 2)
    tabela.AddField("QntMatMed43", TBtrieveFieldType.Real, 256, 4)
    tabela.AddField("CodigoMatMed44", TBtrieveFieldType.Integer, 260, 2)
    tabela.AddField("QntMatMed44", TBtrieveFieldType.Real, 262, 4)
    tabela.AddField("CodigoMatMed45", TBtrieveFieldType.Integer, 266, 2)
    tabela.AddField("QntMatMed45", TBtrieveFieldType.Real, 268, 4)
    tabela.AddField("CodigoMatMed46", TBtrieveFieldType.Integer, 272, 2)
    tabela.AddField("QntMatMed46", TBtrieveFieldType.Real, 274, 4)
    tabela.AddField("CodigoMatMed47", TBtrieveFieldType.Integer, 278, 2)
    tabela.AddField("QntMatMed47", TBtrieveFieldType.Real, 280, 4)
    tabela.AddField("CodigoMatMed48", TBtrieveFieldType.Integer, 284, 2)
    tabela.AddField("QntMatMed48", TBtrieveFieldType.Real, 286, 4)
    tabela.AddField("CodigoMatMed49", TBtrieveFieldType.Integer, 290, 2)
    tabela.AddField("QntMatMed49", TBtrieveFieldType.Real, 292, 4)
    tabela.AddField("CodigoMatMed50", TBtrieveFieldType.Integer, 296, 2)
    tabela.AddField("QntMatMed50", TBtrieveFieldType.Real, 298, 4)
    ' Fee slots continue directly after material slot 50 ends at 302. Fee slot n starts at 302 +
    ' (n-1)*6, so slot 20 starts at 416 and the record ends at 422 bytes.
    tabela.AddField("CodigoTaxa1", TBtrieveFieldType.Integer, 302, 2)
    tabela.AddField("QntTaxa1", TBtrieveFieldType.Real, 304, 4)
    tabela.AddField("CodigoTaxa2", TBtrieveFieldType.Integer, 308, 2)
    tabela.AddField("QntTaxa2", TBtrieveFieldType.Real, 310, 4)
    tabela.AddField("CodigoTaxa3", TBtrieveFieldType.Integer, 314, 2)
    tabela.AddField("QntTaxa3", TBtrieveFieldType.Real, 316, 4)
    tabela.AddField("CodigoTaxa4", TBtrieveFieldType.Integer, 320, 2)
    tabela.AddField("QntTaxa4", TBtrieveFieldType.Real, 322, 4)
    tabela.AddField("CodigoTaxa5", TBtrieveFieldType.Integer, 326, 2)
    tabela.AddField("QntTaxa5", TBtrieveFieldType.Real, 328, 4)
    tabela.AddField("CodigoTaxa6", TBtrieveFieldType.Integer, 332, 2)
    tabela.AddField("QntTaxa6", TBtrieveFieldType.Real, 334, 4)
    tabela.AddField("CodigoTaxa7", TBtrieveFieldType.Integer, 338, 2)
    tabela.AddField("QntTaxa7", TBtrieveFieldType.Real, 340, 4)
    tabela.AddField("CodigoTaxa8", TBtrieveFieldType.Integer, 344, 2)
    tabela.AddField("QntTaxa8", TBtrieveFieldType.Real, 346, 4)
    tabela.AddField("CodigoTaxa9", TBtrieveFieldType.Integer, 350, 2)
    tabela.AddField("QntTaxa9", TBtrieveFieldType.Real, 352, 4)
    tabela.AddField("CodigoTaxa10", TBtrieveFieldType.Integer, 356, 2)
    tabela.AddField("QntTaxa10", TBtrieveFieldType.Real, 358, 4)
    tabela.AddField("CodigoTaxa11", TBtrieveFieldType.Integer, 362, 2)
    tabela.AddField("QntTaxa11", TBtrieveFieldType.Real, 364, 4)
    tabela.AddField("CodigoTaxa12", TBtrieveFieldType.Integer, 368, 2)
    tabela.AddField("QntTaxa12", TBtrieveFieldType.Real, 370, 4)
    tabela.AddField("CodigoTaxa13", TBtrieveFieldType.Integer, 374, 2)
    tabela.AddField("QntTaxa13", TBtrieveFieldType.Real, 376, 4)
    tabela.AddField("CodigoTaxa14", TBtrieveFieldType.Integer, 380, 2)
    tabela.AddField("QntTaxa14", TBtrieveFieldType.Real, 382, 4)
    tabela.AddField("CodigoTaxa15", TBtrieveFieldType.Integer, 386, 2)
    tabela.AddField("QntTaxa15", TBtrieveFieldType.Real, 388, 4)
    tabela.AddField("CodigoTaxa16", TBtrieveFieldType.Integer, 392, 2)
    tabela.AddField("QntTaxa16", TBtrieveFieldType.Real, 394, 4)
    tabela.AddField("CodigoTaxa17", TBtrieveFieldType.Integer, 398, 2)
    tabela.AddField("QntTaxa17", TBtrieveFieldType.Real, 400, 4)
    tabela.AddField("CodigoTaxa18", TBtrieveFieldType.Integer, 404, 2)
    tabela.AddField("QntTaxa18", TBtrieveFieldType.Real, 406, 4)
    tabela.AddField("CodigoTaxa19", TBtrieveFieldType.Integer, 410, 2)
    tabela.AddField("QntTaxa19", TBtrieveFieldType.Real, 412, 4)
    tabela.AddField("CodigoTaxa20", TBtrieveFieldType.Integer, 416, 2)
    tabela.AddField("QntTaxa20", TBtrieveFieldType.Real, 418, 4)
    ' The procedure code is the only key. Records can be found by procedure, but no code or
    ' quantity in any slot can be searched through an index.
    tabela.AddIndex("CodProcedimento", 0, "CodProcedimento")
    Return tabela
  End Function

  ''' <summary>
  ''' Builds a catalogue record: a 2-byte Integer code, fixed-width text fields from offset 2 to
  ''' 216, and a Text field for the summary. The summary is declared at offset 216 with size 57000,
  ''' so the layout spans 57216 bytes.
  ''' </summary>
  Public Shared Function Biblioteca() As BtrvTableDef
    Dim tabela As New BtrvTableDef
    tabela.DefaultTableName = "BIBLIOTECA"
    tabela.DefaultFileName = "BIBLIO.DAT"
    ' Define os campos
    tabela.AddField("CodBiblioteca", TBtrieveFieldType.Integer, 0, 2)
    tabela.AddField("Titulo", TBtrieveFieldType.String, 2, 50)
    tabela.AddField("Autor", TBtrieveFieldType.String, 52, 50)
    tabela.AddField("Ano", TBtrieveFieldType.String, 102, 4)
    tabela.AddField("Assunto", TBtrieveFieldType.String, 106, 30)
    tabela.AddField("Tipo", TBtrieveFieldType.String, 136, 20)
    tabela.AddField("Local", TBtrieveFieldType.String, 156, 60)
    ' The summary is the last field and starts where Local ends (156+60=216). No index uses it, so
    ' it can only be read once a record has been found through another key.
    tabela.AddField("Resumo", TBtrieveFieldType.Text, 216, 57000)
    ' Define os indices
    tabela.AddIndex("CodBiblioteca", 0, "CodBiblioteca")
    ' Indexes 1 to 4 each key a single text field, so records can be browsed by title, author,
    ' year or subject. Ano is a 4-character string, so it sorts as text; that matches numeric
    ' order only while every year is written with exactly four digits.
    tabela.AddIndex("Titulo", 1, "Titulo")
    tabela.AddIndex("Autor", 2, "Autor")
    tabela.AddIndex("Ano", 3, "Ano")
    tabela.AddIndex("Assunto", 4, "Assunto")
    Return tabela
  End Function

  ''' <summary>
  ''' Builds keyword rows that pair a 2-byte Integer code with a 30-character word. The code has the
  ''' same type and size as CodBiblioteca in the Biblioteca layout. Index 0 leads from a code to its
  ''' words, and index 1 leads from a word to the codes that carry it.
  ''' </summary>
  Public Shared Function ChaveBiblioteca() As BtrvTableDef
    Dim bookKeywordsTable As New BtrvTableDef
    bookKeywordsTable.DefaultTableName = "CHAVEBIBLIOTECA"
    bookKeywordsTable.DefaultFileName = "CHAVES.DAT"
    bookKeywordsTable.AddField("CodBiblioteca", TBtrieveFieldType.Integer, 0, 2)
    bookKeywordsTable.AddField("Palavra", TBtrieveFieldType.String, 2, 30)
    bookKeywordsTable.AddIndex("CodBiblioteca", 0, "CodBiblioteca")
    bookKeywordsTable.AddIndex("Palavra", 1, "Palavra")
    Return bookKeywordsTable
  End Function

  ''' <summary>
  ''' Builds generic patient data rows. Each row is keyed by its own 4-byte Long code and holds a
  ''' patient code, a Tipo that separates kinds of rows, an Atributo name and a Valor Text of 5000
  ''' bytes at offset 151. The layout therefore spans 5151 bytes.
  ''' </summary>
  Public Shared Function DadosPaciente() As BtrvTableDef
    Dim table As New BtrvTableDef

    table.DefaultTableName = "DADOPACIENTE"
    table.DefaultFileName = "DADOPACI.DAT"
    table.AddField("CodDadoPaciente", TBtrieveFieldType.Long, 0, 4)
    table.AddField("CodPaciente", TBtrieveFieldType.Long, 4, 4)
    table.AddField("Tipo", TBtrieveFieldType.Long, 8, 4)
    table.AddField("Usuario", TBtrieveFieldType.String, 12, 8)
    ' Data is declared as LStr, while Hora and the other text fields use String. Index 2 includes
    ' Data, so any change to its type or size changes how that index compares and orders keys.
    table.AddField("Data", TBtrieveFieldType.LStr, 20, 8)
    table.AddField("Hora", TBtrieveFieldType.String, 28, 5)
    table.AddField("Status", TBtrieveFieldType.Long, 33, 4)
    table.AddField("Info", TBtrieveFieldType.String, 37, 30)
    ' FillerInt and FillerStr take bytes 67 to 100 between Info and Atributo. Removing them would
    ' move Atributo and Valor and break the match with stored records.
    table.AddField("FillerInt", TBtrieveFieldType.Long, 67, 4)
    table.AddField("FillerStr", TBtrieveFieldType.String, 71, 30)
    table.AddField("Atributo", TBtrieveFieldType.String, 101, 50)
    table.AddField("Valor", TBtrieveFieldType.Text, 151, 5000)

    ' Segmented keys compare their fields left to right. Most indexes here start with Tipo, so a
    ' search for one kind of row stays within that kind and is then ordered by the next field.
    table.AddIndex("CodDadoPaciente", 0, "CodDadoPaciente")
    table.AddIndex("Tipo+Atributo", 1, "Tipo", "Atributo")
    ' Index 2 puts one patient's rows of a given Tipo next to each other, in Data order. Index 5
    ' does the same but orders by Atributo, so one attribute of one patient can be found directly.
    table.AddIndex("Tipo+CodPaciente+Data", 2, "Tipo", "CodPaciente", "Data")
    table.AddIndex("Tipo+Status+Atributo", 3, "Tipo", "Status", "Atributo")
    table.AddIndex("Atributo", 4, "Atributo")
    table.AddIndex("Tipo+CodPaciente+Atributo", 5, "Tipo", "CodPaciente", "Atributo")
    ' Index 6 is the only one that starts with the patient code. It gathers all of a patient's
    ' rows across every Tipo, grouped by Tipo.
    table.AddIndex("CodPaciente+Tipo", 6, "CodPaciente", "Tipo")

    Return table
  End Function

  ''' <summary>
  ''' Builds an image catalogue record. The key Codigo is a 10-character string, not a number, so
  ''' index 0 orders codes as text: "10" comes before "9". Data here is 10 characters wide, while
  ''' the other layouts in this class use 8. The record ends at 322 bytes.
  ''' </summary>
  Public Shared Function BancoImagens() As BtrvTableDef
    Dim tabela As New BtrvTableDef
    tabela.DefaultFileName = "IMAGEM.DAT"
    tabela.DefaultTableName = "BancoImagens"
    tabela.AddField("Codigo", TBtrieveFieldType.String, 0, 10)
    tabela.AddField("Titulo", TBtrieveFieldType.String, 10, 50)
    tabela.AddField("Arquivo", TBtrieveFieldType.String, 60, 50)
    tabela.AddField("Texto", TBtrieveFieldType.String, 110, 180)
    tabela.AddField("Grupo", TBtrieveFieldType.String, 290, 20)
    tabela.AddField("Data", TBtrieveFieldType.String, 310, 10)
    tabela.AddField("Associacoes ", TBtrieveFieldType.String, 320, 2)
    ' Only the code and the title are indexed. A lookup by Grupo, Arquivo or Data has to scan the
    ' records.
    tabela.AddIndex("Codigo", 0, "Codigo")
    tabela.AddIndex("Titulo", 1, "Titulo")
    Return tabela
  End Function

  ''' <summary>
  ''' Builds image records keyed by a 4-byte Long code. Two flags are combined with Or on that code,
  ''' so the field carries both the case-insensitive and the auto-increment attributes. Fixed fields
  ''' run to offset 485, reserved filler fills the rest up to 588 bytes, and nine indexes serve
  ''' lookups by code, GUID, file, title, patient, owner and date.
  ''' </summary>
  Public Shared Function Imagens() As BtrvTableDef
    Dim table As New BtrvTableDef
    table.DefaultFileName = "IMAGENS.DAT"
    table.DefaultTableName = "Imagens"

    ' Coloquei AutoInc para não haver o risco de colocarmos autoinc indevidamente

    table.AddField("CodImagem", TBtrieveFieldType.Long, 0, 4, enumFlagsCampoTableDef.CaseInsensitive Or enumFlagsCampoTableDef.AutoInc)
    ' 38 characters fits a GUID in its braced text form: 32 hex digits, 4 hyphens and 2 braces.
    ' Index 1 makes this a second way to find a record, besides the numeric code.
    table.AddField("GUID", TBtrieveFieldType.String, 4, 38)
    table.AddField("TipoImagem", TBtrieveFieldType.String, 42, 1)
    table.AddField("NomeArquivo", TBtrieveFieldType.String, 43, 50)
    table.AddField("CaminhoArquivo", TBtrieveFieldType.String, 93, 50)
    table.AddField("Titulo", TBtrieveFieldType.String, 143, 100)
    table.AddField("CodObsGeral", TBtrieveFieldType.Long, 243, 4)
    table.AddField("CodPaciente", TBtrieveFieldType.Long, 247, 4)
    ' An owner can be identified by the Long CodDonoImagem, by the 50-character ChaveDonoImagem,
    ' or by both. Index 6 searches by the string key and index 7 by the number.
    table.AddField("CodDonoImagem", TBtrieveFieldType.Long, 251, 4)
    table.AddField("ChaveDonoImagem", TBtrieveFieldType.String, 255, 50)
    ' Data (8 characters) and Hora (5 characters) are plain strings. Indexes 4, 5 and 8 order
    ' records by them as text, so those indexes are chronological only if every record writes them
    ' in a fixed format whose text order matches time order.
    table.AddField("Data", TBtrieveFieldType.String, 305, 8)
    table.AddField("Hora", TBtrieveFieldType.String, 313, 5)
    table.AddField("UsuariosPermitidos", TBtrieveFieldType.String, 318, 100)
    table.AddField("TipoLocal", TBtrieveFieldType.String, 418, 2)
    table.AddField("LocalArmazenagem", TBtrieveFieldType.String, 420, 30)
    table.AddField("LabelArquivamento", TBtrieveFieldType.String, 450, 30)
    table.AddField("Extensao", TBtrieveFieldType.String, 480, 5)
    ' Filler, FillerInt1 and FillerInt2 reserve bytes 485 to 587 and are not indexed. Giving them
    ' a use without moving them keeps records already stored in this layout readable.
    table.AddField("Filler", TBtrieveFieldType.String, 485, 95)
    table.AddField("FillerInt1", TBtrieveFieldType.Long, 580, 4)
    table.AddField("FillerInt2", TBtrieveFieldType.Long, 584, 4)

    table.AddIndex("CodImagem", 0, "CodImagem")      ' Codigo
    table.AddIndex("GUID", 1, "GUID")                ' GUID (Global Unique Identifier)
    table.AddIndex("TipoImagem+NomeArquivo", 2, "TipoImagem", "NomeArquivo") 'Indice pra achar a imagem pela Imagem-Tipo e Nome de arquivo
    ' Index 3 orders by the 100-character title alone, across all image types and patients.
    table.AddIndex("Titulo", 3, "Titulo")
    'INDICE PARA ACHAR A FOTO PELO PACIENTE AO QUAL PERTENCE SUAS FOTOS , TIPO , DATA E HORA.
    table.AddIndex("CodPaciente+TipoImagem+Data+Hora", 4, "CodPaciente", "TipoImagem", "Data", "Hora")

    ' Colocamos dois índices, um usa o Paciente como chave de busca, e o outro não. Isto maximiza a flexibilidade
    ' nas buscas.

    table.AddIndex("TipoImagem+CodPaciente+Data+ChaveDonoImagem", 5, "TipoImagem", "CodPaciente", "Data", "ChaveDonoImagem")
    table.AddIndex("TipoImagem+ChaveDonoImagem", 6, "TipoImagem", "ChaveDonoImagem")
    table.AddIndex("TipoImagem+CodDonoImagem", 7, "TipoImagem", "CodDonoImagem")
    ' Index 8 lists one image type by date and time across all patients and owners, because
    ' CodPaciente is not part of the key.
    table.AddIndex("TipoImagem+Data+Hora", 8, "TipoImagem", "Data", "Hora")
    Return table
  End Function

  ''' <summary>
  ''' Builds item rows that belong to a guide through CodGuiaTISS. Each row records an item type, an
  ''' internal item code, a 20-character TUSS code, a description, requested and executed quantities
  ''' as 4-byte Reals, a unit, and a 2-byte table number. The record ends at 304 bytes, after two
  ''' reserved Longs and a 100-character filler.
  ''' </summary>
  Public Shared Function ProcedimentosTISS() As BtrvTableDef
    Dim table As New BtrvTableDef

    table.DefaultTableName = "ProcedimentosTISS"
    table.DefaultFileName = "PROCTISS.DAT"
    table.AddField("CodProcTISS", TBtrieveFieldType.Long, 0, 4)
    table.AddField("CodGuiaTISS", TBtrieveFieldType.Long, 4, 4)
    ' TipoItem is a single character and is the second segment of index 2. Items of one guide are
    ' therefore grouped by this character, in text order.
    table.AddField("TipoItem", TBtrieveFieldType.String, 8, 1)
    table.AddField("CodItemDoctors", TBtrieveFieldType.Long, 9, 4)
    table.AddField("CodTUSS", TBtrieveFieldType.String, 13, 20)
    table.AddField("DescricaoItem", TBtrieveFieldType.String, 33, 80)
    table.AddField("QntSolicitada", TBtrieveFieldType.Real, 113, 4)
    table.AddField("QntExecutada", TBtrieveFieldType.Real, 117, 4)
    table.AddField("Unidade", TBtrieveFieldType.String, 121, 5)
    table.AddField("Tabela", TBtrieveFieldType.Integer, 126, 2)
    ' Data is an 8-character string and is not part of any index. Ordering items by date requires
    ' reading them all through one of the guide keys.
    table.AddField("Data", TBtrieveFieldType.String, 128, 8)
    table.AddField("ViaAdministracao", TBtrieveFieldType.String, 136, 30)
    table.AddField("Frequencia", TBtrieveFieldType.String, 166, 30)
    table.AddField("FillerInt1", TBtrieveFieldType.Long, 196, 4)
    table.AddField("FillerInt2", TBtrieveFieldType.Long, 200, 4)
    table.AddField("Filler", TBtrieveFieldType.String, 204, 100)

    table.AddIndex("CodProcTISS", 0, "CodProcTISS")
    table.AddIndex("CodGuiaTISS", 1, "CodGuiaTISS")
    ' Index 1 returns every item of one guide whatever its type, and index 2 narrows that to one
    ' type within the guide. Both keys begin with the same field, so the same guide can be
    ' searched through either one.
    table.AddIndex("CodGuiaTISS+TipoItem", 2, "CodGuiaTISS", "TipoItem")

    Return table
  End Function

End Class
