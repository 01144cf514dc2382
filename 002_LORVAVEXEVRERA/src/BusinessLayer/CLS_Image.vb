' Converts images to and from byte arrays and writes a scaled JPEG copy of a bitmap to disk. The
' path overload of ShrinkImage loads the file and hands the bitmap to the other overload, which
' takes ownership of it and disposes it.
Namespace BusinessLayer
Public Class CLS_Image

    Public Shared Function ConvertImageToByteArray(ImageToConvert As Image, FormatOfImage As Imaging.ImageFormat) As Byte()
        Dim ReturnedBytes As Byte() = Nothing

        Try
            Using ms As New IO.MemoryStream()
                ImageToConvert.Save(ms, FormatOfImage)
                ReturnedBytes = ms.ToArray()
            End Using
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_Image.ConvertImageToByteArray: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

        Return ReturnedBytes
    End Function

    ''' <summary>
    ''' Returns Nothing for a Nothing array. The MemoryStream is left open because Image.FromStream
    ''' needs its stream for as long as the image lives.
    ''' </summary>
    Public Shared Function GetImageFromByteArray(ByteArray As Byte()) As Image
        If (Not ByteArray Is Nothing) Then

            Dim ReturnImage As Image
            Dim ms As New IO.MemoryStream(ByteArray)
            ReturnImage = Image.FromStream(ms)

            Return ReturnImage
        Else
            Return Nothing
        End If
    End Function

    Public Shared Function ShrinkImage(SourceImageFileFullPath As String, TargetImageFileFullPath As String, DesiredWidth As Integer, DesiredHeight As Integer) As Boolean
        ' The Bitmap built from the file is disposed by the called overload, which releases the
        ' file.
        Return ShrinkImage(New Bitmap(SourceImageFileFullPath), TargetImageFileFullPath, DesiredWidth, DesiredHeight)
    End Function

    Public Shared Function ShrinkImage(SourceImage As Bitmap, TargetImageFileFullPath As String, DesiredWidth As Integer, DesiredHeight As Integer) As Boolean
        Dim myBitmap As Bitmap = Nothing
        Dim ImageMyOne As Bitmap = Nothing
        Dim Graph As Graphics = Nothing
        Dim MyEncoderParameters As Imaging.EncoderParameters = Nothing
        Try
            ' The source is copied into a new bitmap and then disposed, so the caller must not use
            ' SourceImage after this call.
            myBitmap = New Bitmap(SourceImage.Width, SourceImage.Height)
            Dim grph As Graphics = Graphics.FromImage(myBitmap)
            grph.DrawImage(SourceImage, 0, 0, myBitmap.Width, myBitmap.Height)
            grph.Dispose()
            SourceImage.Dispose()

            Dim Bx As Boolean = False
            Dim By As Boolean = False
            'Si la altura es mayor a la longitud, entonces se ajustará por su valor más grande (Altura)
            If myBitmap.Height > myBitmap.Width Then
                Bx = False
                By = True
            End If

            If myBitmap.Width < DesiredWidth Then 'No es preciso reducir el ancho, por tanto no ajustamos su dimensión
                Bx = False
                If myBitmap.Height > DesiredHeight Then
                    By = True
                End If
            End If

            ' Only By changes the scale. It is set for an image taller than wide, or for one
            ' narrower than DesiredWidth and taller than DesiredHeight, and gives DesiredHeight /
            ' height; otherwise the factor stays 1. With DesiredHeight 400, a 600x800 image scales
            ' by 0.5 to 300x400 and a 100x200 one is enlarged by 2; an 800x600 one at least
            ' DesiredWidth wide keeps 800x600.
            Dim Heightproportion As Single = 1
            If myBitmap.Width > 0 Then
                If Bx Then
                    Heightproportion = DesiredWidth / myBitmap.Width
                End If
            End If

            If myBitmap.Height > 0 Then
                If By Then
                    Heightproportion = DesiredHeight / myBitmap.Height
                End If
            End If

            ' CType to Integer rounds each scaled side to the nearest whole pixel.
            ImageMyOne = New Bitmap(CType(myBitmap.Width * Heightproportion, Integer), CType(myBitmap.Height * Heightproportion, Integer))

            Graph = Graphics.FromImage(ImageMyOne)
            Graph.DrawImage(myBitmap, 0, 0, ImageMyOne.Width, ImageMyOne.Height)

            ' The copy is saved with the JPEG encoder at quality 80, whatever extension
            ' TargetImageFileFullPath has.
            MyEncoderParameters = New Imaging.EncoderParameters(1)
            MyEncoderParameters.Param(0) = New Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 80)

            Dim MyImageCodecInfo As System.Drawing.Imaging.ImageCodecInfo = Nothing
            Dim MyImageCodecInfoArr As System.Drawing.Imaging.ImageCodecInfo() = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
            For i As Integer = 0 To MyImageCodecInfoArr.Length - 1
                If MyImageCodecInfoArr(i).MimeType = "image/jpeg" Then
                    MyImageCodecInfo = MyImageCodecInfoArr(i)
                    Exit For
                End If
            Next
            ImageMyOne.Save(TargetImageFileFullPath, MyImageCodecInfo, MyEncoderParameters)

            ' Opening the saved file as a Bitmap makes an unreadable result throw into the catch
            ' below instead of returning True.
            Dim myBitmapaux As Bitmap = New Bitmap(TargetImageFileFullPath)
            Dim myAuxBitmap As Bitmap = New Bitmap(myBitmapaux.Width, myBitmapaux.Height)
            Dim grph_ As Graphics = Graphics.FromImage(myAuxBitmap)
            grph_.DrawImage(myBitmapaux, 0, 0, myAuxBitmap.Width, myAuxBitmap.Height)
            grph_.Dispose()
            myBitmapaux.Dispose()
            myAuxBitmap.Dispose()

            ' Graph is cleared after disposing so that the Finally block, which frees the
            ' remaining objects on both success and failure, does not dispose it twice.
            Graph.Dispose()
            Graph = Nothing

            Return True
        Catch ex As Exception
            ' The caller receives a plain Exception whose message carries the method name; the
            ' original exception is not attached.
            Dim Message As String = String.Format("CLS_Image.ShrinkImage: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        Finally
            If Not Graph Is Nothing Then Graph.Dispose()
            If Not ImageMyOne Is Nothing Then ImageMyOne.Dispose()
            If Not MyEncoderParameters Is Nothing Then MyEncoderParameters.Dispose()
            If Not myBitmap Is Nothing Then myBitmap.Dispose()
        End Try
    End Function

End Class
End Namespace
