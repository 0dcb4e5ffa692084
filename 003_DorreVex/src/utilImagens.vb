' Converts images between disk files, byte arrays, Base64 strings and Image objects, and maps
' images to MIME types and file extensions. The byte-array and Base64 paths all meet in
' GetImageFromByteArray, and every SaveImageToDisk overload ends in the one taking an Image.
' EnumTipoImagem picks the output format, which GetImageFormatByEnum turns into an ImageFormat. No
' state is shared, so the methods can be called in any order.
Option Strict On
Option Explicit On
Option Infer On

Imports System.IO

Public Class utilImagens

    Public Shared Function LoadImageFromDiskAsByteArray(FullPath As String, TipoImg As EnumTipoImagem) As Byte()

        ' The file is decoded and then encoded again in the requested format, so the bytes can
        ' differ from the file's own bytes; Using disposes the image, which releases the file when
        ' the method ends.
        Using imgtolADD As Image = Image.FromFile(FullPath), stream As New MemoryStream()

            ' There is no Case Else, so an integer cast to EnumTipoImagem that matches no member
            ' leaves the stream empty and yields a zero-length array.
            Select Case TipoImg

                Case EnumTipoImagem.eJPG
                    imgtolADD.Save(stream, Imaging.ImageFormat.Jpeg)
                Case EnumTipoImagem.ePNG
                    imgtolADD.Save(stream, Imaging.ImageFormat.Png)
                Case EnumTipoImagem.eGIF
                    imgtolADD.Save(stream, Imaging.ImageFormat.Gif)
                Case EnumTipoImagem.eBMP
                    imgtolADD.Save(stream, Imaging.ImageFormat.Bmp)
                Case EnumTipoImagem.eTiff
                    imgtolADD.Save(stream, Imaging.ImageFormat.Tiff)
                Case EnumTipoImagem.eWMF
                    imgtolADD.Save(stream, Imaging.ImageFormat.Wmf)

            End Select

            Return stream.ToArray

        End Using

    End Function


    ''' <summary>
    ''' Returns True only when the write completes; a Nothing image, a missing folder without
    ''' permission to create it, or any exception gives False.
    ''' </summary>
    Public Shared Function SaveImageToDisk(Imagem As Image,
                                           NomeArquivo As String,
                                           Diretorio As String,
                                           Optional CriarDiretorioSeNaoExistir As Boolean = False,
                                           Optional Formato As EnumTipoImagem = EnumTipoImagem.eJPG) As Boolean

        Try

            If Imagem IsNot Nothing Then

                If Not Directory.Exists(Diretorio) Then

                    If CriarDiretorioSeNaoExistir Then
                        Directory.CreateDirectory(Diretorio)
                    Else
                        Return False
                    End If

                End If

                ' The file name is joined as given, e.g. "C:\img" and "a.jpg" give "C:\img\a.jpg";
                ' no extension is added to match Formato.
                Dim lFullPath As String = Diretorio + "\" + NomeArquivo

                ' The image is first copied into a new Bitmap, and that copy is what gets saved.
                Dim bmp As New Drawing.Bitmap(Imagem)

                bmp.Save(lFullPath, GetImageFormatByEnum(Formato))

                Return True

            Else
                Return False
            End If

        Catch ex As Exception
            Dim Str As String = ex.ToString
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Decodes the bytes and passes the image to the Image overload, so the same folder rules and
    ''' False results apply.
    ''' </summary>
    Public Shared Function SaveImageToDisk(ImgArray As Byte(),
                                       NomeArquivo As String,
                                       Diretorio As String,
                                       Optional CriarDiretorioSeNaoExistir As Boolean = False,
                                       Optional Formato As EnumTipoImagem = EnumTipoImagem.eJPG) As Boolean

        Dim Img As Drawing.Image = GetImageFromByteArray(ImgArray)

        If Img IsNot Nothing Then
            Return SaveImageToDisk(Img, NomeArquivo, Diretorio, CriarDiretorioSeNaoExistir, Formato)
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Passes the decoded image on unchecked; the Image overload returns False if it is Nothing.
    ''' </summary>
    Public Shared Function SaveImageToDisk(Img64String As String,
                                   NomeArquivo As String,
                                   Diretorio As String,
                                   Optional CriarDiretorioSeNaoExistir As Boolean = False,
                                   Optional Formato As EnumTipoImagem = EnumTipoImagem.eJPG) As Boolean

        Dim Img As Drawing.Image = GetImageFromBase64String(Img64String)

        Return SaveImageToDisk(Img, NomeArquivo, Diretorio, CriarDiretorioSeNaoExistir, Formato)

    End Function

    ''' <summary>
    ''' eJPG has value 0, so it is both the default of the Formato parameters and the value of an
    ''' unset variable of this type.
    ''' </summary>
    Enum EnumTipoImagem
        eJPG
        eGIF
        ePNG
        eBMP
        eTiff
        eWMF
    End Enum

    Public Shared Function LoadImageFromDiskAsImage(FullPath As String,
                                                    TipoImg As EnumTipoImagem) As Image

        ' The file is encoded into the chosen format and the bytes decoded again, so the returned
        ' image has that format rather than the file's.
        Return GetImageFromByteArray(LoadImageFromDiskAsByteArray(FullPath, TipoImg))

    End Function


    Public Shared Function GetImageFromByteArray(byteArrayIn As Byte()) As Image

        ' The stream stays open: the image reads from it for as long as it lives.
        Dim ms As New MemoryStream(byteArrayIn)

        Return Image.FromStream(ms)

    End Function


    Public Shared Function GetByteArrayFromImage(inImg As Image) As Byte()

        Dim imgCvtr As New ImageConverter

        ' Unlike LoadImageFromDiskAsByteArray, no format is requested here; ImageConverter decides
        ' how the image is encoded.
        Return DirectCast(imgCvtr.ConvertTo(inImg, GetType(Byte())), Byte())

    End Function

    Public Shared Function GetImageFromBase64String(inImg64String As String) As Image

        Dim baIn As Byte() = Convert.FromBase64String(inImg64String)

        Return GetImageFromByteArray(baIn)

    End Function

    Public Shared Function GetBase64StringFromImage(inImg As Image) As String

        ' Nothing in gives Nothing out rather than an empty string.
        If inImg Is Nothing Then
            Return Nothing
        Else

            Dim baIn As Byte() = GetByteArrayFromImage(inImg)

            Return Convert.ToBase64String(baIn)
        End If

    End Function

    Public Shared Function GetMimeTypeFromImage(i As Image) As String

        ' RawFormat identifies the format the image was decoded from and is compared with each
        ' installed decoder's FormatID.
        Dim Guid As System.Guid = i.RawFormat.Guid

        For Each CODECINFO As Imaging.ImageCodecInfo In Imaging.ImageCodecInfo.GetImageDecoders()

            If CODECINFO.FormatID = Guid Then
                Return CODECINFO.MimeType
            End If

        Next

        ' An empty string means no decoder matched, for example for a Bitmap built in memory,
        ' whose raw format is not a file format.
        Return ""

    End Function

    Public Shared Function GetExtensaoFromImage(i As Image) As String

        Dim MimeType As String = GetMimeTypeFromImage(i)

        ' Trimming and lowercasing make the substring tests below ignore case; an empty MIME type
        ' matches none of them.
        MimeType = MimeType.Trim.ToLower

        ' The tests run in order and the first match wins, e.g. "image/jpeg" gives "jpg" and
        ' "image/tiff" gives "tif".
        If MimeType.Contains("jpeg") Or MimeType.Contains("jpg") Then
            Return "jpg"
        ElseIf MimeType.Contains("png") Then
            Return "png"
        ElseIf MimeType.Contains("bmp") Then
            Return "bmp"
        ElseIf MimeType.Contains("gif") Then
            Return "gif"
        ElseIf MimeType.Contains("tif") Then
            Return "tif"
        ElseIf MimeType.Contains("windows/metafile") Then
            Return "wmf"
        ElseIf MimeType.Contains("tga") Then
            Return "tga"
        Else
            Return ""
        End If


    End Function

    Public Shared Function GetImageFormatByEnum(Tipo As EnumTipoImagem) As Imaging.ImageFormat

        Select Case Tipo

            Case EnumTipoImagem.eJPG
                Return Imaging.ImageFormat.Jpeg
            Case EnumTipoImagem.ePNG
                Return Imaging.ImageFormat.Png
            Case EnumTipoImagem.eBMP
                Return Imaging.ImageFormat.Bmp
            Case EnumTipoImagem.eGIF
                Return Imaging.ImageFormat.Gif
            Case EnumTipoImagem.eTiff
                Return Imaging.ImageFormat.Tiff
            Case EnumTipoImagem.eWMF
                Return Imaging.ImageFormat.Wmf
            ' Reached only by a value that matches no member; the Nothing result then goes on to
            ' Bitmap.Save in SaveImageToDisk.
            Case Else
                Return Nothing
        End Select

    End Function

End Class
