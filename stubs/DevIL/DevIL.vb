' Stand-in for the DevIL.NET wrapper, which no registry serves: the one call the explorer makes,
' handed on to the DevIL library itself (libIL.so.1, Debian's libdevil1c2).
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace DevIL

    Public Class DevIL
        Private Const IL_BGRA As Integer = &H80E1
        Private Const IL_UNSIGNED_BYTE As Integer = &H1401
        Private Const IL_ORIGIN_SET As Integer = &H600
        Private Const IL_ORIGIN_UPPER_LEFT As Integer = &H602
        Private Const IL_IMAGE_WIDTH As Integer = &HDE4
        Private Const IL_IMAGE_HEIGHT As Integer = &HDE5
        Private Const IL As String = "libIL.so.1"

        <DllImport(IL)> Private Shared Sub ilInit()
        End Sub
        <DllImport(IL)> Private Shared Function ilEnable(ByVal mode As Integer) As Byte
        End Function
        <DllImport(IL)> Private Shared Function ilOriginFunc(ByVal mode As Integer) As Byte
        End Function
        <DllImport(IL)> Private Shared Function ilGenImage() As Integer
        End Function
        <DllImport(IL)> Private Shared Sub ilBindImage(ByVal image As Integer)
        End Sub
        <DllImport(IL)> Private Shared Function ilLoadImage(<MarshalAs(UnmanagedType.LPStr)> ByVal fileName As String) As Byte
        End Function
        <DllImport(IL)> Private Shared Function ilConvertImage(ByVal format As Integer, ByVal type As Integer) As Byte
        End Function
        <DllImport(IL)> Private Shared Function ilGetInteger(ByVal mode As Integer) As Integer
        End Function
        <DllImport(IL)> Private Shared Function ilCopyPixels(ByVal x As Integer, ByVal y As Integer, ByVal z As Integer, ByVal width As Integer, ByVal height As Integer, ByVal depth As Integer, ByVal format As Integer, ByVal type As Integer, ByVal data As IntPtr) As Integer
        End Function
        <DllImport(IL)> Private Shared Sub ilDeleteImage(ByVal image As Integer)
        End Sub

        ''' <summary>
        ''' Loads any image that DevIL reads; Nothing when it cannot. As under Windows, a backslash in
        ''' the path is a separator.
        ''' </summary>
        Public Shared Function LoadBitmap(ByVal path As String) As Bitmap
            ilInit()
            ilEnable(IL_ORIGIN_SET)
            ilOriginFunc(IL_ORIGIN_UPPER_LEFT)
            Dim image As Integer = ilGenImage()
            ilBindImage(image)
            Try
                If ilLoadImage(path.Replace("\"c, IO.Path.DirectorySeparatorChar)) = 0 OrElse ilConvertImage(IL_BGRA, IL_UNSIGNED_BYTE) = 0 Then Return Nothing
                Dim width As Integer = ilGetInteger(IL_IMAGE_WIDTH)
                Dim height As Integer = ilGetInteger(IL_IMAGE_HEIGHT)
                Dim result As New Bitmap(width, height, PixelFormat.Format32bppArgb)
                Dim bits As BitmapData = result.LockBits(New Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
                ilCopyPixels(0, 0, 0, width, height, 1, IL_BGRA, IL_UNSIGNED_BYTE, bits.Scan0)
                result.UnlockBits(bits)
                Return result
            Finally
                ilDeleteImage(image)
            End Try
        End Function
    End Class
End Namespace
