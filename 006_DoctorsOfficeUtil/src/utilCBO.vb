''' <summary>
''' Maps a numeric CBO occupation code to a Portuguese description of a health profession through
''' one shared function that keeps no state. A single Select Case compares the code against fixed
''' constants and returns the text of the branch that matches, so nothing has to be set up or called
''' first. Several different codes map to the same text. Codes outside the table fall through to an
''' empty string rather than raising an error.
''' </summary>
Public Class utilCBO
    ''' <summary>
    ''' Shared, so callers write utilCBO.getDescricaoCBOByCod(code) without creating an instance.
    ''' The argument is the whole six-digit number; for example, 225125 returns "Clínico Geral".
    ''' Zero, negative or unlisted values are not rejected and simply reach Case Else.
    ''' </summary>
    Public Shared Function getDescricaoCBOByCod(ByVal codCBO As Integer) As String

        ' Branches are tested from top to bottom, and the first Case equal to codCBO returns. When
        ' a code is listed more than once, only its earliest position has any effect, so before
        ' adding a code, search the whole block to check that it is not already listed above.
        Select Case codCBO
            ' Case Is = n is a plain equality test. The codes are not kept in numeric order, so a
            ' branch's position says nothing about its value.
            Case Is = 201115
                Return "Geneticista"
            Case Is = 203015 'CBO-S (em uso)
                Return "Pesquisador em biologia de microorganismos e parasitas"
            Case Is = 213150
                Return "Físico médico"
            Case Is = 221105
                Return "Biólogo"
            ' Most medical specialties here use codes that begin with 2251, 2252 or 2253, but they
            ' are interleaved by name rather than sorted by number.
            Case Is = 225105
                Return "Acupunturista"
            Case Is = 225110
                Return "Alergista e imunologista"
            Case Is = 225148
                Return "Anatomopatologista"
            Case Is = 225205
                Return "Anestesiologista"
            Case Is = 225115
                Return "Angiologista"
            Case Is = 225120
                Return "Cardiologista"
            Case Is = 225210
                Return "Cirurgião cardiovascular"
            Case Is = 225215
                Return "Cirurgião de cabeça e pescoço"
            Case Is = 225220
                Return "Cirurgião do aparelho digestivo"
            Case Is = 225225
                Return "Cirurgião geral"
            Case Is = 225230
                Return "Cirurgião pediátrico"
            Case Is = 225235
                Return "Cirurgião plástico"
            Case Is = 225240
                Return "Cirurgião torácico"
            Case Is = 225305
                Return "Citopatologista"
            Case Is = 225125
                Return "Clínico Geral"
            Case Is = 225130
                Return "Médico de família e comunidade"
            Case Is = 225135
                Return "Dermatologista"
            Case Is = 225140
                Return "Médico do trabalho"
            Case Is = 225310
                Return "Endoscopia"
            Case Is = 225145
                Return "Medicina de tráfego"
            Case Is = 225150
                Return "Medicina intensiva"
            Case Is = 225315
                Return "Medicina nuclear"
            Case Is = 225320
                Return "Radiologia e diagnóstico por imagem"
            Case Is = 225155
                Return "Endocrinologista e metabologista"
            Case Is = 225160
                Return "Fisiatra"
            Case Is = 225245
                Return "Foniatra"
            Case Is = 225165
                Return "Gastroenterologista"
            Case Is = 225170
                Return "Generalista"
            ' 225175 returns the same text as 201115 at the top, so the returned description alone
            ' cannot tell a caller which of the two codes was passed.
            Case Is = 225175
                Return "Geneticista"
            Case Is = 225180
                Return "Geriatra"
            Case Is = 225250
                Return "Ginecologista e obstetra"
            Case Is = 225185
                Return "Hematologista"
            Case Is = 225190
                Return "Hemoterapeuta"
            Case Is = 225195
                Return "Homeopata"
            Case Is = 225103
                Return "Infectologista"
            Case Is = 225106
                Return "Legista"
            Case Is = 225255
                Return "Mastologista"
            Case Is = 225109
                Return "Nefrologista"
            Case Is = 225260
                Return "Neurocirurgião"
            Case Is = 225350
                Return "Neurofisiologista"
            Case Is = 225112
                Return "Neurologista"
            Case Is = 225118
                Return "Nutrologista"
            Case Is = 225265
                Return "Oftalmologista"
            Case Is = 225121
                Return "Oncologista"
            Case Is = 225270
                Return "Ortopedista e traumatologista"
            Case Is = 225275
                Return "Otorrinolaringologista"
            Case Is = 225325
                Return "Patologista clínico"
            Case Is = 225124
                Return "Pediatra"
            Case Is = 225127
                Return "Pneumologista"
            Case Is = 225280
                Return "Proctologista"
            Case Is = 225133
                Return "Psiquiatra"
            Case Is = 225330
                Return "Radioterapeuta"
            Case Is = 225136
                Return "Reumatologista"
            Case Is = 225139
                Return "Sanitarista"
            Case Is = 225285
                Return "Urologista"

                'ENFERMEIRO / TÉCNICO DE ENFERMAGEM
            Case Is = 223505 'Enfermeiro
                Return "Enfermeiro"
            ' Technical and auxiliary nursing roles sit in the 3222xx range, while the nurse above
            ' is 223505. A range test on 2235 would therefore miss them.
            Case Is = 322205 'TEC ENFERMAGEM
                Return "Técnico de enfermagem"
            Case Is = 322220
                Return "Técnico de enfermagpsiquiátrica"
            Case Is = 322230 'AUX ENFERMAGEM
                Return "Auxiliar de enfermagem"

            Case Is = 516210 'Cuidador De Idosos
                Return "Cuidador de idosos"

                'FISIOTERAPEUTA
            Case Is = 223605
                ' Physiotherapy specialties run from 223605 to 223660 in steps of five. 223620 is
                ' listed further down, and 223610 and 223615 appear nowhere, so they reach Case
                ' Else and return an empty string.
                Return "Fisioterapeuta geral"
            Case Is = 223625
                Return "Fisioterapeuta respiratória"
            Case Is = 223630
                Return "Fisioterapeuta neurofuncional"
            Case Is = 223635
                Return "Fisioterapeuta traumato-ortopédico funcional"
            Case Is = 223640
                Return "Fisioterapeuta osteopata"
            Case Is = 223645
                Return "Fisioterapeuta quiropraxista"
            Case Is = 223650
                Return "Fisioterapeuta acupunturista"
            Case Is = 223655
                Return "Fisioterapeuta esportivo"
            Case Is = 223660
                Return "Fisioterapeuta do trabalho"

            Case Is = 223910
                Return "Ortoptista"
            Case Is = 223620
                Return "Peripatologista"
            Case Is = 223905 'Terapeuta ocupacional
                Return "Terapeuta ocupacional"
            Case Is = 223710
                Return "Nutricionista"
            Case Is = 223810 'Fonoaudiólogo
                Return "Fonoaudiólogo"
            Case Is = 239425 'PSICOPEDAGOGO
                Return "Psicopedagogo"
            ' Only 251510 and the neighbouring 2515xx codes below are mapped. Any other psychology
            ' code returns an empty string.
            Case Is = 251510 'PSICOLOGO
                Return "Psicólogo clínico"
            Case Is = 251545
                Return "Neuropsicólogo"
            Case Is = 251550 'Psicanalista
                Return "Psicanalista"
            Case Is = 251605
                Return "Assistente social"
            Case Is = 225121 'onco?
                Return "Oncologista clínico"
            Case Is = 225325 'patologista?
                Return "Patologista"
            Case Is = 225122 'cancer pediatrico?
                Return "Cancerologista pediátrico"
            Case Is = 225142 'SAUDE DA FAMILIA
                Return "Médico da estratégia de saúde da família"
            ' 225151 returns the same text as 225205 in the earlier anaesthesiology branch.
            Case Is = 225151 'ANESTE
                Return "Anestesiologista"
            Case Is = 225203
                Return "Cirurgia vascular"
            Case Is = 225290
                Return "Cancerologista cirúrgico"
            Case Is = 225295 'Cirurgia da Mão
                Return "Cirurgião da mão"
            Case Is = 225335
                Return "Patologista clínico / medicina laboratorial"
            ' 225340 shares its text with 225190 listed earlier, so reports grouped by description
            ' merge the two codes.
            Case Is = 225340 'Hemoterapeuta
                Return "Hemoterapeuta"
            Case Is = 225345 'Hiperbarista
                Return "Hiperbarista"

            ' 999999 is the only code with an explicit message for a requester that gave no code.
            ' Keeping it separate from Case Else lets callers tell a declared unknown from an
            ' unrecognised number.
            Case Is = 999999
                Return "CBO-S desconhecido ou não informado pelo solicitante"

            ' Every other value returns an empty string rather than Nothing, including 0, the
            ' default of an unassigned Integer. Callers should check String.IsNullOrEmpty before
            ' showing the result or treating the code as valid.
            Case Else
                Return ""

        End Select

    End Function
End Class
