Imports System
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

Namespace Utils
   ''' <summary>
   ''' Every member is Shared. The TripleDES methods share one provider, key and IV through the
   ''' fields below, while the URL methods build their own DES provider and key on each call.
   ''' </summary>
   Public Class utilCrypt

#Region " Private Properties "

      ''' <summary>
      ''' Each call asks this one provider for a fresh encryptor or decryptor with the same key and
      ''' IV, so output from EncryptString or EncryptByteArray can be reversed only by DecryptString
      ''' or DecryptByteArray.
      ''' </summary>
      Private Shared m_des As New TripleDESCryptoServiceProvider
      Private Shared m_utf8 As New UTF8Encoding

      ''' <summary>
      ''' This is a 24-byte array used as the TripleDES key. Changing it makes every value encrypted
      ''' earlier impossible to decrypt.
      ''' </summary>
      Private Shared m_key() As Byte = {0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, _
                                        12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23}
      ''' <summary>
      ''' This is an 8-byte IV, which matches the 8-byte TripleDES block size that CreateEncryptor
      ''' and CreateDecryptor require.
      ''' </summary>
      Private Shared m_iv() As Byte = {0, 0, 0, 0, 0, 0, 0, 0}

#End Region

#Region " Private Methods "

      ' Crypto function with a arbidrary input length
      Private Shared Function Transform(ByVal input() As Byte, ByVal CryptoTransform As ICryptoTransform) As Byte()
         ' create the necessary streams
         Dim memStream As New MemoryStream
         ' In Write mode, the transformed bytes pile up in memStream as input is written, and are
         ' read back afterwards.
         Dim cryptStream As New CryptoStream(memStream, CryptoTransform, CryptoStreamMode.Write)
         ' transform the bytes as requested
         cryptStream.Write(input, 0, input.Length)
         ' FlushFinalBlock pads and writes the last block. Without it, the final partial block
         ' would be missing. With the default PKCS7 padding, 5 input bytes encrypt to 8, and 8
         ' bytes encrypt to 16.
         cryptStream.FlushFinalBlock()
         ' Read the memory stream and convert it back into byte array
         memStream.Position = 0
         ' A VB array bound is the upper index, so Length - 1 gives an array of exactly Length
         ' bytes.
         Dim result(CInt(memStream.Length - 1)) As Byte
         ' The read starts at position 0, which was reset above. Otherwise it would read nothing
         ' from the end of the stream.
         memStream.Read(result, 0, result.Length)
         ' close and release the streams
         memStream.Close()
         cryptStream.Close()
         ' hand back the encrypted buffer
         Return result
      End Function

#End Region

#Region " Public Methods "

      Public Shared Function EncryptByteArray(ByVal input() As Byte) As Byte()
         ' The result length rounds up to the next multiple of 8 bytes.
         Return Transform(input, m_des.CreateEncryptor(m_key, m_iv))
      End Function

      Public Shared Function DecryptByteArray(ByVal input() As Byte) As Byte()
         ' The input must come from EncryptByteArray or use the same key and IV. Otherwise the
         ' padding check typically throws CryptographicException.
         Return Transform(input, m_des.CreateDecryptor(m_key, m_iv))
      End Function

      Public Shared Function EncryptString(ByVal text As String) As String
         ' UTF-8 lets any character survive the round trip. A Nothing text throws
         ' ArgumentNullException here.
         Dim input() As Byte = m_utf8.GetBytes(text)
         Dim buffer() As Byte = Transform(input, m_des.CreateEncryptor(m_key, m_iv))
         ' Base64 turns the cipher bytes into storable text: 8 bytes become 12 characters.
         Return Convert.ToBase64String(buffer)
      End Function

      Public Shared Function DecryptString(ByVal text As String) As String
         ' Text that is not valid Base64 throws FormatException before any decryption.
         Dim input() As Byte = Convert.FromBase64String(text)
         Dim buffer() As Byte = Transform(input, m_des.CreateDecryptor(m_key, m_iv))
         ' The same UTF-8 encoding is used as in EncryptString, so the original string comes back.
         Return m_utf8.GetString(buffer)
      End Function

#End Region

#Region " Métodos - Disponibilizado via URL "

      ''' <summary>
      ''' Single DES is used with a key and IV built from fixed literals by Convert2ByteArray. The
      ''' Base64 result can contain '+', '/' and '=', which have meaning inside URLs.
      ''' </summary>
      Public Shared Function EncryptURL(ByVal id As String) As String
         Try
            Dim Enc_bKey() As Byte
            Dim Enc_bIV() As Byte
            ' Each character of the literal becomes one byte holding its character code.
            ' DecryptURL must use the same two literals.
            Enc_bKey = Convert2ByteArray("CHANGEME")
            Enc_bIV = Convert2ByteArray("CHANGEMEIV")
            Dim inputByteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(id)
            Dim cs As CryptoStream
            Dim des As DESCryptoServiceProvider = New DESCryptoServiceProvider
            Dim mstream As MemoryStream = New MemoryStream
            cs = New CryptoStream(mstream, des.CreateEncryptor(Enc_bKey, Enc_bIV), _
            CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            ' ToArray returns every byte written, including the final block flushed above.
            Return Convert.ToBase64String(mstream.ToArray())
         Catch ex As Exception
            Throw ex
         End Try
      End Function

      ''' <summary>
      ''' This reverses EncryptURL with the same DES key and IV literals and UTF-8 decoding. Input
      ''' that is not Base64, or was encrypted differently, raises the exception, which is rethrown.
      ''' </summary>
      Public Shared Function DecryptURL(ByVal id As String) As String
         Try
            Dim Dec_bKey() As Byte
            Dim Dec_bIV() As Byte
            Dec_bKey = Convert2ByteArray("CHANGEME")
            Dec_bIV = Convert2ByteArray("CHANGEMEIV")
            Dim inputByteArray(id.Length) As Byte
            inputByteArray = Convert.FromBase64String(id)
            Dim cs As CryptoStream
            Dim des As DESCryptoServiceProvider = New DESCryptoServiceProvider
            Dim mstream As MemoryStream = New MemoryStream
            cs = New CryptoStream(mstream, des.CreateDecryptor(Dec_bKey, Dec_bIV), _
              CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF8
            ' UTF-8 matches the encoding EncryptURL used on the id.
            Return (encoding.GetString(mstream.ToArray()))
         Catch ex As Exception
            Throw ex
         End Try
      End Function

      ''' <summary>
      ''' Each character maps to one byte by its code: "A" gives 65. A character above code 255
      ''' makes Convert.ToByte throw OverflowException.
      ''' </summary>
      Private Shared Function Convert2ByteArray(ByVal strInput As String) As Byte()
         Dim c() As Char = strInput.ToCharArray
         Dim b(c.Length - 1) As Byte
         For i As Integer = 0 To b.Length - 1
            b(i) = Convert.ToByte(c(i))
         Next
         Return b
      End Function

#End Region

   End Class
End Namespace
