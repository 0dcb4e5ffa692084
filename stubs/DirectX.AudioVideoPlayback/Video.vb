' Stand-in for Microsoft.DirectX.AudioVideoPlayback.Video (Managed DirectX video playback).
' No video is decoded or drawn: it keeps the file, owner control, size and position; Play
' raises Starting. With no decoding there is no end of the stream, so Ending is never raised.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Microsoft.DirectX.AudioVideoPlayback

    Public Class Video

        Public Event Starting As EventHandler
        Public Event Ending As EventHandler

        Public ReadOnly Property FileName As String
        Public Property Owner As Control
        Public Property Size As Size
        Public Property CurrentPosition As Double
        Public ReadOnly Property Playing As Boolean

        Public Sub New(fileName As String)
            If Not IO.File.Exists(fileName) Then
                Throw New IO.FileNotFoundException("Video file not found.", fileName)
            End If
            _FileName = fileName
        End Sub

        Public Sub Play()
            _Playing = True
            RaiseEvent Starting(Me, EventArgs.Empty)
        End Sub

    End Class

End Namespace
