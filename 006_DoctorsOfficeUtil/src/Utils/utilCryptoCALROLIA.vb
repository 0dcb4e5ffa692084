Imports System.Security.Cryptography
Imports System.IO
Imports System.Security
Imports System.Text

Namespace Utils
''' <summary>
''' The private constructor and NotInheritable leave only the two Shared methods in use.
''' </summary>
Public NotInheritable Class utilCryptoCALROLIA

#Region "Constructor"

   ''' <summary>
   ''' Construtor.
   ''' </summary>
   Private Sub New()
   End Sub

#End Region

#Region "Public Methods"

   ''' <summary>
   ''' The text is encoded as UTF-16 and encrypted with Rijndael. The key and IV are derived from a
   ''' fixed password and salt through Rfc2898DeriveBytes, so the same clear text always yields the
   ''' same Base64 output.
   ''' </summary>
   Public Shared Function Encrypt(ByVal clearText As String) As String
      Dim encryptionPassword As String = "CHANGE_ME_PASSWORD"
      Dim clearBytes() As Byte = Encoding.Unicode.GetBytes(clearText)
      Using encryptor As Rijndael = Rijndael.Create()
         Dim pdb As New Rfc2898DeriveBytes(encryptionPassword, _
             New Byte() {&H0, &H0, &H0, &H0, &H0, _
             &H0, &H0, &H0, &H0, &H0, _
             &H0, &H0, &H0})
         ' The key takes the first 32 derived bytes and the IV the next 16. Decrypt must request
         ' them in the same order and sizes, or it gets a different key.
         encryptor.Key = pdb.GetBytes(32)
         encryptor.IV = pdb.GetBytes(16)
         Using ms As New MemoryStream()
            Using cs As New CryptoStream(ms, _
                encryptor.CreateEncryptor(), _
                CryptoStreamMode.Write)
               cs.Write(clearBytes, 0, clearBytes.Length)
               ' Closing the CryptoStream flushes the padded final block into ms before ToArray
               ' reads it. MemoryStream.ToArray still works after the stream is closed.
               cs.Close()
            End Using
            clearText = Convert.ToBase64String(ms.ToArray())
         End Using
      End Using
      Return clearText
   End Function

   Public Shared Function Decrypt(ByVal cipherText As String) As String
      Dim encryptionPassword As String = "CHANGE_ME_PASSWORD"
      ' A '+' that became a space, as happens when Base64 passes through a form-decoded URL, is
      ' restored before decoding.
      cipherText = cipherText.Replace(" ", "+")
      Dim cipherBytes() As Byte = Convert.FromBase64String(cipherText)
      Using encryptor As Rijndael = Rijndael.Create()
         Dim pdb As New Rfc2898DeriveBytes(encryptionPassword, _
             New Byte() {&H0, &H0, &H0, &H0, &H0, _
             &H0, &H0, &H0, &H0, &H0, _
             &H0, &H0, &H0})
         encryptor.Key = pdb.GetBytes(32)
         encryptor.IV = pdb.GetBytes(16)
         Using ms As New MemoryStream()
            Using cs As New CryptoStream(ms, _
                encryptor.CreateDecryptor(), _
                CryptoStreamMode.Write)
               cs.Write(cipherBytes, 0, cipherBytes.Length)
               cs.Close()
            End Using
            ' Encoding.Unicode matches the UTF-16 encoding Encrypt used.
            cipherText = Encoding.Unicode.GetString(ms.ToArray())
         End Using
      End Using
      Return cipherText
   End Function

#End Region

End Class
End Namespace
