' Holds one patient's data as plain properties for an insert or update, with no logic of its own.
' Each Integer and Short property starts at 0 and each String property at an empty string, so a
' new instance holds no Nothing values until a caller sets one. The date of birth is kept as text
' and is not parsed or checked here.
Namespace Models

    Public Class mdlPacienteInsertUpdate
        ''' <summary>
        ''' CodPaciente stays 0 unless set, and nothing in this class tells an insert apart from an
        ''' update.
        ''' </summary>
        Public Property CodPaciente As Integer = 0
        Public Property CodMedico As Integer = 0
        Public Property Nome As String = ""
        Public Property NomeSocial As String = ""
        Public Property DtNascimento As String = ""
        Public Property Sexo As String = ""
        ''' <summary>
        ''' Cor and EstadoCivil are numeric Short codes rather than text, and this class does not
        ''' define what each number means.
        ''' </summary>
        Public Property Cor As Short = 0
        Public Property EstadoCivil As Short = 0
        Public Property Profissao As String = ""
        Public Property Naturalidade As String = ""
        Public Property Endereco As String = ""
        Public Property Cidade As String = ""
        Public Property UF As String = ""
        Public Property CEP As String = ""
        Public Property FonePrincipal As String = ""
        ''' <summary>
        ''' Each of the three phones repeats the same set of fields: a type, a Zap value and an
        ''' operator, all kept as strings.
        ''' </summary>
        Public Property FonePrincipalTipo As String = ""
        Public Property FonePrincipalZap As String = ""
        Public Property FonePrincipalOperadora As String = ""
        Public Property Fone2 As String = ""
        Public Property Fone2Tipo As String = ""
        Public Property Fone2Zap As String = ""
        Public Property Fone2Operadora As String = ""
        Public Property Fone3 As String = ""
        Public Property Fone3Tipo As String = ""
        Public Property Fone3Zap As String = ""
        Public Property Fone3Operadora As String = ""
        Public Property FoneSMS As String = ""
        Public Property PaiNome As String = ""
        Public Property PaiProfissao As String = ""
        Public Property PaiPaciente As String = ""
        Public Property MaeNome As String = ""
        Public Property MaeProfissao As String = ""
        Public Property MaePaciente As String = ""
        Public Property ConjugeNome As String = ""
        Public Property ConjugeProfiss As String = ""
        Public Property Procedencia As String = ""
        Public Property Indicacao As String = ""
        Public Property CodConvenio As String = ""
        Public Property Email As String = ""
        Public Property Matricula As String = ""
        Public Property CPF As String = ""
        Public Property RG As String = ""
        Public Property Observacoes As String = ""
    End Class

End Namespace
