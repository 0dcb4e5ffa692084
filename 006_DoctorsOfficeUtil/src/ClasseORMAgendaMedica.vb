' Describes one appointment record as public fields on a ClasseORMBase subclass, and lists those
' fields' names as strings through ObtemMembros. The name list follows the field declaration
' order, so index 0 is DATA and 31 is OBSERVACAO. Adding, removing or renaming a field needs the
' matching change in ObtemMembros to keep the two aligned.
Imports ZenleTro

Public Class ClasseORMAgendaMedica
    Inherits ClasseORMBase
    Public DATA, HORA, NOMEPACIENTE, ATENDENTE, PACIENTECONFIRMADO, TEMOBS As String
    Public CONVENIO, TEMFICHA As Integer
    Public TIPO As String '(1 – garantido, 0 – livre)
    Public HORACHEGADA As Integer
    Public CODPACIENTE As Long
    Public EFETIVADA, TELEFONE As String
    Public USRMARCACAO, DTMARCACAO, HORAMARCACAO As String
    Public USRCONFIRMACAO, DTCONFIRMACAO, HORACONFIRMACAO As String
    Public DTULTIMAALTERACAO, HORAULTIMAALTERACAO As String
    Public CODAGENDAMENTO As Long
    Public NOMEAGENDA As String
    Public ENVIARSMS, ENVIAREMAIL As String
    Public EMAIL, TELEFONE2 As String
    Public NUMAGENDAMENTO As Integer
    Public QNTAGENDAMENTOS As Integer
    Public CODPROXIMOAGENDAMENTO As Long
    Public FILLER As String

    Public OBSERVACAO As String 'Só exite em memória para popular o banco
    Public Function ObtemMembros(Optional ByVal IdxMembro As Integer = -1) As String()
        ' sRetorno(31) sets an upper bound of 31, which gives 32 slots, one for each name assigned
        ' below; adding a name means raising this bound.
        Dim sRetorno(31), sRetornoObtem() As String
        sRetorno(0) = "DATA"
        sRetorno(1) = "HORA"
        sRetorno(2) = "NOMEPACIENTE"
        sRetorno(3) = "ATENDENTE"
        sRetorno(4) = "PACIENTECONFIRMADO"
        sRetorno(5) = "TEMOBS"
        sRetorno(6) = "CONVENIO"
        sRetorno(7) = "TEMFICHA"
        sRetorno(8) = "TIPO"
        sRetorno(9) = "HORACHEGADA"
        sRetorno(10) = "CODPACIENTE"
        sRetorno(11) = "EFETIVADA"
        sRetorno(12) = "TELEFONE"
        sRetorno(13) = "USRMARCACAO"
        sRetorno(14) = "DTMARCACAO"
        sRetorno(15) = "HORAMARCACAO"
        sRetorno(16) = "USRCONFIRMACAO"
        sRetorno(17) = "DTCONFIRMACAO"
        sRetorno(18) = "HORACONFIRMACAO"
        sRetorno(19) = "DTULTIMAALTERACAO"
        sRetorno(20) = "HORAULTIMAALTERACAO"
        sRetorno(21) = "CODAGENDAMENTO"
        sRetorno(22) = "NOMEAGENDA"
        sRetorno(23) = "ENVIARSMS"
        sRetorno(24) = "ENVIAREMAIL"
        sRetorno(25) = "EMAIL"
        sRetorno(26) = "TELEFONE2"
        sRetorno(27) = "NUMAGENDAMENTO"
        sRetorno(28) = "QNTAGENDAMENTOS"
        sRetorno(29) = "CODPROXIMOAGENDAMENTO"
        sRetorno(30) = "FILLER"
        ' OBSERVACAO is in memory only, as its field comment says, but it is still listed, so the
        ' full list includes it as well.
        sRetorno(31) = "OBSERVACAO"
        ' The default -1 returns the whole array; any other value returns a new one-element array,
        ' for example IdxMembro 2 gives {"NOMEPACIENTE"}, and a value outside 0 to 31 raises
        ' IndexOutOfRangeException at the lookup.
        If IdxMembro = -1 Then
            Return sRetorno
        Else
            ReDim sRetornoObtem(0)
            sRetornoObtem(0) = sRetorno(IdxMembro)
            Return sRetornoObtem
        End If
    End Function

End Class
