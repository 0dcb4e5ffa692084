' Builds the text of a Pix payment code. GerarStrPIX fills a template whose fields are each a
' two-digit ID, a two-digit length and the value, by replacing @ placeholders. It then appends a
' four-hex-digit checksum from CRC16_CCITT_FALSE, computed over everything before it, including
' the trailing 6304. Tam is reused as the running length for each field in turn, so every block
' sets it before its replacements. The result is either the full payload or text starting with
' ERRO; followed by a message, and callers must check for that prefix.
Namespace Utils

Public Class utilPIX

    ''' <summary>
    ''' Selects which key check GerarStrPIX applies. Values outside 0 to 4 are rejected as missing
    ''' required fields.
    ''' </summary>
    Public Enum eTipoChavePix As Integer
        eChaveAleatoria = 0
        eChaveCNPJ = 1
        eChaveCPF = 2
        eChaveEmail = 3
        eChaveTelefone = 4
    End Enum

    Public Shared Function GerarStrPIX(Nome_Recebedor As String, TipoChave As eTipoChavePix, _
                                        ChavePIX_Recebedor As String, Cidade_Recebedor As String, Optional Valor As Double = 0, _
                                        Optional Identificacao_Transacao As String = "", _
                                        Optional Descricao_Transacao As String = "") As String

        ' Each @ token is replaced below by a length or a value. The description and amount tokens
        ' become empty text when not given, so those fields vanish from the output. The fixed
        ' segments between the tokens follow the same ID, length, value shape.
        Dim StrPix As String = "00020126@T_C_MAI0014br.gov.bcb.pix" + _
                                "01@T_MAI_KEY@KEY_PIX@ID_T_MAI_INF@INF" + _
                                "520400005303986@ID_T_VL_TRANSC@VL_TRANSAC" + _
                                "5802BR59@T_RECEBEDOR@RECEBEDOR" + _
                                "60@T_CITY@CITY" + _
                                "62@T_C_IDENTIFICACAO05@T_IDENFICICACAO@IDENFICICACAO" + _
                                "6304"
        Dim Tam As Integer
        Dim Retorno As String
        Dim ErroMsg As String

        ' From here on, any runtime error jumps to REND, which returns ERRO; plus the error
        ' description instead of throwing.
        On Error GoTo REND

        Err.Clear()

        ' A blank name, key or city, or an out-of-range key type, ends at label 50 with a fixed
        ' message. These checks use the untrimmed inputs, so a value made only of spaces passes
        ' here.
        If Nome_Recebedor = "" Or _
            TipoChave < eTipoChavePix.eChaveAleatoria Or _
            TipoChave > eTipoChavePix.eChaveTelefone Or _
            ChavePIX_Recebedor = "" Or _
            Cidade_Recebedor = "" Then
            ErroMsg = "Campos obrigatorios não informados"
            GoTo 50
        End If

        ' Each key type checks its own shape and sets Tam to the key length used in the account
        ' block. A random key must be 36 characters with a hyphen. CNPJ and CPF must be 14 and 11
        ' numeric characters. Email must be over 5 characters with an @. Phone must be 14
        ' characters containing +55, such as +55 followed by 11 digits.
        Select Case TipoChave

            Case eTipoChavePix.eChaveAleatoria
                If Len(ChavePIX_Recebedor) = 36 And InStr(1, ChavePIX_Recebedor, "-") > 0 Then
                    Tam = 36
                Else
                    Tam = 0
                    ErroMsg = "CHAVE INVALIDA"
                    GoTo 50
                End If
            Case eTipoChavePix.eChaveCNPJ
                If Len(ChavePIX_Recebedor) = 14 And IsNumeric(ChavePIX_Recebedor) Then
                    Tam = 14
                Else
                    Tam = 0
                    ErroMsg = "CHAVE INVALIDA"
                    GoTo 50
                End If
            Case eTipoChavePix.eChaveCPF
                If Len(ChavePIX_Recebedor) = 11 And IsNumeric(ChavePIX_Recebedor) Then
                    Tam = 11
                Else
                    Tam = 0
                    ErroMsg = "CHAVE INVALIDA"
                    GoTo 50
                End If
            Case eTipoChavePix.eChaveEmail
                If Len(ChavePIX_Recebedor) > 5 And InStr(1, ChavePIX_Recebedor, "@") > 0 Then
                    ' The length check above counts surrounding spaces, but Tam is taken from the
                    ' trimmed key, matching the trimmed text inserted at @KEY_PIX.
                    Tam = Len(Trim(ChavePIX_Recebedor))
                Else
                    Tam = 0
                    ErroMsg = "CHAVE INVALIDA"
                    GoTo 50
                End If
            Case eTipoChavePix.eChaveTelefone
                If Len(ChavePIX_Recebedor) = 14 And InStr(1, ChavePIX_Recebedor, "+55") > 0 Then
                    Tam = 14
                Else
                    Tam = 0
                    ErroMsg = "CHAVE INVALIDA"
                    GoTo 50
                End If
        End Select

        StrPix = Replace(StrPix, "@T_MAI_KEY", Format(Tam, "00"))
        StrPix = Replace(StrPix, "@KEY_PIX", Trim(ChavePIX_Recebedor))

        Descricao_Transacao = Trim(Descricao_Transacao)
        If Descricao_Transacao <> "" Then
            ' The account block holds the 18-character domain field, 4 characters of ID and length
            ' for the key, the key, 4 for the description's ID and length, and the description.
            ' That is 26 plus both lengths, and it must fit a two-digit length, so more than 99 is
            ' rejected. An 11-character key with a 20-character description gives 57.
            If Len(Descricao_Transacao) + Tam + 26 > 99 Then
                ErroMsg = "Mensagem com tamanho superior ao permitido"
                GoTo 50
            End If
            Tam = Tam + 26 + Len(Descricao_Transacao)
            StrPix = Replace(StrPix, "@T_C_MAI", Format(Tam, "00"))

            Tam = Len(Descricao_Transacao)
            StrPix = Replace(StrPix, "@ID_T_MAI_INF", "02" + Format(Tam, "00"))
            StrPix = Replace(StrPix, "@INF", Trim(Descricao_Transacao))
        Else
            ' Without a description only 22 fixed characters are added, so an 11-character CPF key
            ' gives 33 and the block starts 2633.
            Tam = Tam + 22
            StrPix = Replace(StrPix, "@T_C_MAI", Format(Tam, "00"))
            StrPix = Replace(StrPix, "@ID_T_MAI_INF", "")
            StrPix = Replace(StrPix, "@INF", "")
        End If

        ' An amount of zero or less omits the amount field entirely.
        If Valor > 0 Then
            ' The value is written with two decimals and a comma decimal separator. The replacements
            ' turn it into the dot the payload carries.
            Dim Valor_Verificata As String = CDbl(Valor).ToString("0.00", New System.Globalization.NumberFormatInfo() With {.NumberDecimalSeparator = ","})
            Valor_Verificata = Replace(Valor_Verificata, ".", "")
            Valor_Verificata = Replace(Valor_Verificata, ",", ".")

            ' Example: 150 becomes "150,00", then "150.00", and 150.5 becomes "150,50", then
            ' "150.50".
            If InStr(1, Valor_Verificata, ".") <= 0 Then
                Valor_Verificata = Valor_Verificata + ".00"
            Else
                Dim centavos As String = Right(Valor_Verificata, 2)
                If InStr(1, centavos, ".") = 1 Then
                    Valor_Verificata = Valor_Verificata + "0"
                End If
            End If

            ' For example, 150.5 becomes 150.50, six characters, so the field is written as
            ' 5406150.50.
            Tam = Len(Valor_Verificata)
            StrPix = Replace(StrPix, "@ID_T_VL_TRANSC", "54" + Format(Tam, "00"))
            StrPix = Replace(StrPix, "@VL_TRANSAC", Trim(Valor_Verificata))
        Else
            Tam = 0
            StrPix = Replace(StrPix, "@ID_T_VL_TRANSC", "")
            StrPix = Replace(StrPix, "@VL_TRANSAC", "")
        End If

        ' Name and city each become their two-digit trimmed length followed by the trimmed text,
        ' after the fixed IDs 59 and 60 in the template.
        Tam = Len(Trim(Nome_Recebedor))
        StrPix = Replace(StrPix, "@T_RECEBEDOR", Format(Tam, "00"))
        StrPix = Replace(StrPix, "@RECEBEDOR", Trim(Nome_Recebedor))

        Tam = Len(Trim(Cidade_Recebedor))
        StrPix = Replace(StrPix, "@T_CITY", Format(Tam, "00"))
        StrPix = Replace(StrPix, "@CITY", Trim(Cidade_Recebedor))

        Identificacao_Transacao = Trim(Identificacao_Transacao)
        If Identificacao_Transacao <> "" Then
            ' The identifier is cut to its first 25 characters. Its subfield 05 sits inside the 62
            ' block, whose length adds the subfield's 4 ID and length characters, so a 7-character
            ' identifier gives 62110507 followed by the text.
            If Len(Identificacao_Transacao) > 25 Then
                Identificacao_Transacao = Left(Identificacao_Transacao, 25)
                Tam = 25
            Else
                Tam = Len(Identificacao_Transacao)
            End If

            StrPix = Replace(StrPix, "@T_IDENFICICACAO", Format(Tam, "00"))
            StrPix = Replace(StrPix, "@IDENFICICACAO", Trim(Identificacao_Transacao))

            Tam = Tam + 4
            StrPix = Replace(StrPix, "@T_C_IDENTIFICACAO", Format(Tam, "00"))
        Else
            ' With no identifier, the block carries *** as a 3-character subfield inside a
            ' 7-character block, written as 62070503***.
            StrPix = Replace(StrPix, "@T_C_IDENTIFICACAO", "07")
            StrPix = Replace(StrPix, "@T_IDENFICICACAO", "03")
            StrPix = Replace(StrPix, "@IDENFICICACAO", "***")
        End If

        ' The checksum is computed only after every placeholder is replaced. It covers the
        ' trailing 6304, so a reader can recompute it over the same text.
        Dim Crc As String = CRC16_CCITT_FALSE(StrPix)
        StrPix = StrPix & Crc
        Return StrPix

REND:
        ' Reached only through On Error, since the success path returns before this label. Retorno
        ' is returned only if no error number is set.
        If Err.Number <> 0 Then
            Return "ERRO;" & Err.Description
        Else
            Return Retorno
        End If
50:
        ' Validation failures land here with ErroMsg set, giving a result such as ERRO;CHAVE
        ' INVALIDA.
        Retorno = "ERRO;" & ErroMsg
        Return Retorno
    End Function

    ''' <summary>
    ''' Computes a 16-bit table-driven checksum over the character codes of value and returns it as
    ''' four uppercase hex digits.
    ''' </summary>
    Private Shared Function CRC16_CCITT_FALSE(ByVal value As String) As String

        Dim temp As String
        Dim Crc16tab_V As String = "&h0000, &h1021, &h2042, &h3063, &h4084, &h50A5, &h60C6, &h70E7," & _
                            "&h8108, &h9129, &hA14A, &hB16B, &hC18C, &hD1AD, &hE1CE, &hF1EF," & _
                            "&h1231, &h0210, &h3273, &h2252, &h52B5, &h4294, &h72F7, &h62D6," & _
                            "&h9339, &h8318, &hB37B, &hA35A, &hD3BD, &hC39C, &hF3FF, &hE3DE," & _
                            "&h2462, &h3443, &h0420, &h1401, &h64E6, &h74C7, &h44A4, &h5485," & _
                            "&hA56A, &hB54B, &h8528, &h9509, &hE5EE, &hF5CF, &hC5AC, &hD58D," & _
                            "&h3653, &h2672, &h1611, &h0630, &h76D7, &h66F6, &h5695, &h46B4," & _
                            "&hB75B, &hA77A, &h9719, &h8738, &hF7DF, &hE7FE, &hD79D, &hC7BC," & _
                            "&h48C4, &h58E5, &h6886, &h78A7, &h0840, &h1861, &h2802, &h3823," & _
                            "&hC9CC, &hD9ED, &hE98E, &hF9AF, &h8948, &h9969, &hA90A, &hB92B," & _
                            "&h5AF5, &h4AD4, &h7AB7, &h6A96, &h1A71, &h0A50, &h3A33, &h2A12," & _
                            "&hDBFD, &hCBDC, &hFBBF, &hEB9E, &h9B79,&h8B58, &hBB3B, &hAB1A," & _
                            "&h6CA6, &h7C87, &h4CE4, &h5CC5, &h2C22, &h3C03, &h0C60, &h1C41," & _
                            "&hEDAE, &hFD8F, &hCDEC, &hDDCD, &hAD2A, &hBD0B, &h8D68, &h9D49," & _
                            "&h7E97, &h6EB6, &h5ED5, &h4EF4, &h3E13, &h2E32, &h1E51, &h0E70," & _
                            "&hFF9F, &hEFBE, &hDFDD, &hCFFC, &hBF1B, &hAF3A, &h9F59, &h8F78," & _
                            "&h9188, &h81A9, &hB1CA, &hA1EB, &hD10C, &hC12D, &hF14E, &hE16F," & _
                            "&h1080, &h00A1, &h30C2, &h20E3, &h5004, &h4025, &h7046, &h6067," & _
                            "&h83B9, &h9398, &hA3FB, &hB3DA, &hC33D, &hD31C, &hE37F, &hF35E," & _
                            "&h02B1, &h1290, &h22F3, &h32D2, &h4235, &h5214, &h6277, &h7256," & _
                            "&hB5EA, &hA5CB, &h95A8, &h8589, &hF56E, &hE54F, &hD52C, &hC50D," & _
                            "&h34E2, &h24C3, &h14A0, &h0481, &h7466, &h6447, &h5424, &h4405," & _
                            "&hA7DB, &hB7FA, &h8799, &h97B8, &hE75F, &hF77E, &hC71D, &hD73C," & _
                            "&h26D3, &h36F2, &h0691, &h16B0,&h6657, &h7676, &h4615, &h5634," & _
                            "&hD94C, &hC96D, &hF90E, &hE92F, &h99C8, &h89E9, &hB98A, &hA9AB," & _
                            "&h5844, &h4865, &h7806, &h6827, &h18C0, &h08E1, &h3882, &h28A3," & _
                            "&hCB7D, &hDB5C, &hEB3F, &hFB1E, &h8BF9, &h9BD8, &hABBB, &hBB9A," & _
                            "&h4A75, &h5A54, &h6A37, &h7A16, &h0AF1, &h1AD0, &h2AB3, &h3A92," & _
                            "&hFD2E, &hED0F, &hDD6C, &hCD4D, &hBDAA, &hAD8B, &h9DE8, &h8DC9," & _
                            "&h7C26, &h6C07, &h5C64, &h4C45, &h3CA2, &h2C83, &h1CE0, &h0CC1," & _
                            "&hEF1F, &hFF3E, &hCF5D, &hDF7C, &hAF9B, &hBFBA, &h8FD9, &h9FF8," & _
                            "&h6E17, &h7E36, &h4E55, &h5E74, &h2E93, &h3EB2, &h0ED1, &h1EF0"

        Dim Crc16tab() As Long = New Long(255) {}
        Dim argument_index As Long
        Dim asc_char As Long
        Dim data() As Byte
        Dim argument As String
        Dim Crc16 As Long
        Dim index As Long
        ' The table text is split on commas into pieces, and each piece's &h text is converted to
        ' Long when assigned. The table is filled only if at least 256 pieces are found.
        Dim temp_array() As String = Split(Crc16tab_V, ",")

        If UBound(temp_array) >= 255 Then
            For j As Integer = 0 To 255
                Crc16tab(j) = temp_array(j)
            Next j
        End If

        argument = value
        argument_index = Len(argument)
        ' Each character's Asc code goes into one byte slot. data has one slot more than there are
        ' characters, and the extra slot is never read.
        ReDim data(argument_index)

        asc_char = 1
        For argument_index = 0 To Len(argument) - 1
            data(argument_index) = Asc(Mid(argument, asc_char, 1))
            asc_char = asc_char + 1
        Next

        ' The register starts at 65535, with all 16 bits set.
        Crc16 = 65535

        For argument_index = 0 To Len(argument) - 1
            ' Integer division binds tighter than Xor, so the register's high byte is combined
            ' with the next data byte to pick a table entry. The register then shifts left one
            ' byte, is masked back to 16 bits and is mixed with that entry.
            index = Crc16 \ 256 Xor data(argument_index)
            Crc16 = ((Crc16 * 256) And 65535) Xor Crc16tab(index)
        Next

        temp = Hex(Crc16)
        ' Hex drops leading zeros, so padding keeps a fixed width: a register of &h0A1F gives A1F,
        ' which becomes 0A1F.
        temp = Right("0000" + temp, 4)
        Return temp
    End Function

End Class

End Namespace
