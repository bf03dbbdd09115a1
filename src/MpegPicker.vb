Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Threading

''' <summary>
''' Running-time conversion formats an AVI file's length as text.
''' </summary>
Module MpegPicker

    Public VideoWidth As String
    Public VideoHeight As String
    Public FrameRate As Integer
    Public PreviewThread As Thread
    Public ý As String
    Public Codec As String
    Public DurationSeconds As String
    Private aviFile As Integer
    Private thumbGraphics As Graphics
    Private frameDelay As Integer
    Private framePointer As Integer
    Private fileHeader As BITMAPFILEHEADER
    Public PreviewRunning As Integer


    Private Declare Function AVIFileOpen Lib "avifil32" (ByRef file As Long, ByVal fileName As String, ByVal mode As Integer, ByVal handler As IntPtr) As Integer
    Private Declare Function AVIFileRelease Lib "avifil32" (ByVal file As Integer) As Integer
    Private Declare Function AVIFileInfo Lib "avifil32" (ByVal file As Integer, ByRef info As AviFileDetails, ByVal size As Integer) As Integer
    Private Declare Function AVIFileGetStream Lib "avifil32" (ByVal file As Integer, ByRef stream As Integer, ByVal streamType As Integer, ByVal index As Integer) As Integer
    Private Declare Function AVIStreamInfo Lib "avifil32" (ByVal stream As Integer, ByRef info As AviStreamDetails, ByVal size As Integer) As Integer
    Private Declare Function AVIStreamStart Lib "avifil32" (ByVal stream As Integer) As Integer
    Private Declare Function AVIStreamLength Lib "avifil32" (ByVal stream As Integer) As Integer
    Private Declare Function AVIStreamGetFrameOpen Lib "avifil32" (ByVal stream As IntPtr, ByRef format As BITMAPINFOHEADER) As Integer
    Private Declare Function AVIStreamGetFrame Lib "avifil32" (ByVal frameObject As Integer, ByVal position As Integer) As Integer
    Private Declare Function AVIStreamGetFrameClose Lib "avifil32" (ByVal frameObject As Integer) As Integer
    Private Declare Function AVIStreamRelease Lib "avifil32" (ByVal stream As Integer) As Integer
    Private Declare Sub AVIFileInit Lib "avifil32" ()
    Private Declare Sub AVIFileExit Lib "avifil32" ()
    Declare Function waveOutSetVolume Lib "winmm.dll" (ByVal device As IntPtr, ByVal volume As UInt16) As Integer
    Declare Function waveOutGetVolume Lib "winmm.dll" (ByVal device As IntPtr, ByVal volume As UInt16) As Integer
    Private Declare Sub ZeroMemory Lib "kernel32" (ByVal destination As IntPtr, ByVal length As Integer)

    Const OF_SHARE_DENY_WRITE As Integer = &H20
    ''' <summary>
    ''' Stream types are FourCC codes packed low byte first, the same order FourCCToString reads them back in.
    ''' </summary>
    Const streamtypeVIDEO As Integer = &H73646976
    Const streamtypeAUDIO As Integer = &H73647561
    Const streamtypeMIDI As Integer = &H7364696D
    Const streamtypeTEXT As Integer = &H73747874
    Const BitmapFileType As Integer = &H4D42

    Dim spareA As Integer = 0
    Dim spareB As Integer = 0
    Dim spareC As Integer = 0
    Dim spareD As Integer = 0
    Dim fileInfo As New AviFileDetails
    Dim streamInfo As New AviStreamDetails
    Dim spareE As Integer = 0
    Dim videoStream As Integer = 1
    Dim spareF As Integer = 1
    Dim bitmapInfo As BITMAPINFOHEADER
    Dim thumbnail As New Bitmap(140, 95)

    Public ç = 0
    ''' <summary>
    ''' Reads size, frame rate, codec and running time of an AVI file into VideoWidth, VideoHeight, FrameRate, Codec and DurationSeconds. It
    ''' may then start PlayPreview on a worker thread to animate a preview on target, which then releases the
    ''' video stream; otherwise it is released here. Any failure ends in the Catch, which releases
    ''' the file, and leaves those fields as they were.
    ''' </summary>
    Public Sub ExtractMovie(ByVal fileName As String, ByVal target As Global.Form6)

        If Not IsNothing(thumbGraphics) Then thumbGraphics.Dispose()
        thumbGraphics = Graphics.FromImage(thumbnail)
        thumbGraphics.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor

        ç = 1
        AVIFileInit()
        Try
            If AVIFileOpen(aviFile, fileName, OF_SHARE_DENY_WRITE, Nothing) = 0 Then
                If AVIFileInfo(aviFile, fileInfo, Marshal.SizeOf(fileInfo)) = 0 Then
                    VideoHeight = fileInfo.dwHeight
                    VideoWidth = fileInfo.dwWidth
                    ' Frames per second are rounded to a whole number. A rate of 30000 over a
                    ' scale of 1001 gives 29.97, which is stored as 30.
                    FrameRate = CType(fileInfo.dwRate / fileInfo.dwScale, Integer)
                    ' Milliseconds between preview frames, rounded up: 30 fps gives 34. If FrameRate
                    ' rounds to 0, the result cannot fit an Integer and the Catch ends the call.
                    frameDelay = System.Math.Ceiling(1000 / FrameRate)
                    ' Codec and length come from the first video stream. If none is found,
                    ' streamInfo keeps what the last file left. The running time below is computed
                    ' from it: stream length over FrameRate, rounded up, so 900 frames at 30 fps is 30
                    ' seconds.
                    If AVIFileGetStream(aviFile, videoStream, streamtypeVIDEO, 0) = 0 Then
                        If AVIStreamInfo(videoStream, streamInfo, Marshal.SizeOf(streamInfo)) = 0 Then
                            Codec = FourCCToString(streamInfo.fccHandler)
                        End If
                    End If
                    DurationSeconds = Math.Ceiling(streamInfo.dwLength / FrameRate)

                    ' Only one preview runs at a time, because PreviewRunning is set here and stays 1 while PlayPreview
                    ' is drawing. AppState.VideoPreview turns previews off altogether.
                    If PreviewRunning = 0 And AppState.VideoPreview Then
                        PreviewRunning = 1
                        PreviewThread = New Thread(AddressOf PlayPreview)
                        PreviewThread.Start(target)

                    Else
                        AVIStreamRelease(videoStream)
                    End If
                Else
                End If

                AVIFileRelease(aviFile)
            Else
            End If
        Catch ex As Exception
            AVIFileRelease(aviFile)
        End Try

        AVIFileExit()
    End Sub
    Public FrameDecoder As Integer = 0
    Public StreamLength As Integer = 0
    Public StreamStart As Integer = 0
    ''' <summary>
    ''' Draws frames of the open video stream onto target. CreateGraphics is called on target
    ''' late-bound, so target must have that method. Runs until the stream ends or AppState.ShowPreview or AppState.IsRunning turns
    ''' false, then releases the stream it was started with.
    ''' </summary>
    Public Sub PlayPreview(ByVal target As Object)

        Dim stream As Integer = videoStream
        PreviewRunning = 1
        FrameDecoder = 0
        StreamLength = 0
        StreamStart = 0
        StreamStart = AVIStreamStart(videoStream)
        StreamLength = AVIStreamLength(videoStream)
        FrameDecoder = AVIStreamGetFrameOpen(CType(videoStream, IntPtr), bitmapInfo)
        AVIStreamGetFrameClose(FrameDecoder)

        ' Requests uncompressed 24-bit frames at the stream's frame size. BITMAPINFOHEADER follows the 40-byte
        ' BITMAPINFOHEADER layout that AVIStreamGetFrameOpen expects, so field order and Pack = 1
        ' must stay.
        bitmapInfo = Nothing
        With bitmapInfo
            .biBitCount = 24
            .biClrImportant = 0
            .biClrUsed = 0
            .biCompression = 0
            .biPlanes = 1
            .biSize = Marshal.SizeOf(bitmapInfo)
            .biXPelsPerMeter = 0
            .biYPelsPerMeter = 0
            .biHeight = streamInfo.rcFrame.Bottom
            .biWidth = streamInfo.rcFrame.Right
        End With
        Try
            FrameDecoder = AVIStreamGetFrameOpen(CType(videoStream, IntPtr), bitmapInfo)
            ' Playback starts one sixteenth into the stream, so a 1600-frame video starts at frame
            ' 100. This first frame only supplies the header whose image size sets the buffer
            ' sizes.
            framePointer = AVIStreamGetFrame(FrameDecoder, StreamLength / 16)
            If framePointer <> 0 Then
                bitmapInfo = CType(Marshal.PtrToStructure(New IntPtr(framePointer), bitmapInfo.GetType), BITMAPINFOHEADER)
                ' Builds a 14-byte bitmap file header so each frame can be read back as a bitmap
                ' file. bfOffBits is the pixel offset: 14 plus 40 gives 54.
                fileHeader = Nothing
                fileHeader.bfType = BitmapFileType
                fileHeader.bfSize = CInt(55 + bitmapInfo.biSizeImage)

                fileHeader.bfReserved2 = 0
                fileHeader.bfReserved1 = 0
                fileHeader.bfOffBits = Marshal.SizeOf(bitmapInfo) + Marshal.SizeOf(fileHeader)
                Dim address As Integer
                Dim bytes() As Byte = Nothing
                ' ReDim takes the last index, so the buffer holds both headers, the pixels and one
                ' spare byte.
                ReDim bytes(CInt(Marshal.SizeOf(bitmapInfo) + Marshal.SizeOf(fileHeader) + bitmapInfo.biSizeImage))

                Dim position As Integer = StreamLength / 16
                Dim newFrame As System.IO.MemoryStream
                ' Both streams wrap the same array without copying it. Whatever the writer and
                ' Marshal.Copy put into bytes is what Image.FromStream reads.
                newFrame = New System.IO.MemoryStream(bytes)
                Dim formGrfx As Graphics
                Dim bitMapStream As New System.IO.MemoryStream(bytes)
                Dim binary As New System.IO.BinaryWriter(bitMapStream)
                formGrfx = target.creategraphics

                formGrfx.InterpolationMode = Drawing2D.InterpolationMode.Bilinear


                ' Clearing AppState.ShowPreview or AppState.IsRunning from another thread stops the preview after the current
                ' frame.
                While (position < StreamLength And AppState.ShowPreview And AppState.IsRunning)
                    framePointer = AVIStreamGetFrame(FrameDecoder, position)
                    Dim buffer As IntPtr
                    buffer = CType(framePointer, System.IntPtr)
                    bitmapInfo = CType(Marshal.PtrToStructure(buffer, bitmapInfo.GetType), BITMAPINFOHEADER)

                    ' The header is written field by field in struct order, little-endian, to
                    ' offsets 0 to 13.
                    binary.Seek(0, IO.SeekOrigin.Begin)
                    binary.Write(fileHeader.bfType)
                    binary.Write(fileHeader.bfSize)
                    binary.Write(fileHeader.bfReserved1)
                    binary.Write(fileHeader.bfReserved2)
                    binary.Write(fileHeader.bfOffBits)
                    buffer = Marshal.AllocHGlobal(Marshal.SizeOf(bitmapInfo))
                    Marshal.StructureToPtr(bitmapInfo, buffer, False)
                    address = buffer.ToInt32()
                    buffer = CType(address, System.IntPtr)
                    Marshal.Copy(buffer, bytes, (Marshal.SizeOf(fileHeader)), Marshal.SizeOf(bitmapInfo) - 1)
                    Marshal.FreeHGlobal(buffer)
                    ' The frame pointer starts with the bitmap header and the pixels follow it.
                    ' The pixels are copied to just after both headers in bytes.
                    address = framePointer + (Marshal.SizeOf(bitmapInfo))
                    buffer = CType(address, System.IntPtr)
                    Marshal.Copy(buffer, bytes, (Marshal.SizeOf(fileHeader)) + (Marshal.SizeOf(bitmapInfo)), CInt(bitmapInfo.biSizeImage))

                    ' Each frame is scaled into a 140 by 95 box, 4 pixels in from the corner.
                    Using frame As Image = System.Drawing.Image.FromStream(newFrame)
                        formGrfx.DrawImage(frame, 4, 4, 140, 95)
                    End Using

                    ' Waits about one frame time so the preview plays near the file's own speed.
                    System.Threading.Thread.Sleep(frameDelay)
                    position = position + 1
                End While

                For index As Integer = 0 To CInt(Marshal.SizeOf(bitmapInfo) + Marshal.SizeOf(fileHeader) + bitmapInfo.biSizeImage - 1)
                    bytes(index) = 0
                Next

                formGrfx.Dispose()
                formGrfx = Nothing
                bitMapStream.Dispose()
                bitMapStream = Nothing
                bitmapInfo = Nothing
                newFrame.Dispose()
                newFrame = Nothing
            End If
            fileHeader = Nothing
        Catch
        Finally
            AVIStreamGetFrameClose(FrameDecoder)
            AVIStreamRelease(stream)
            FrameDecoder = 0
        End Try
        ' PreviewRunning is cleared even after an error, so a later call to ExtractMovie can start a new preview.
        System.GC.Collect()
        PreviewRunning = 0
    End Sub

    ''' <summary>
    ''' Packed to 40 bytes with no padding between fields.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Public Structure BITMAPINFOHEADER
        Public biSize As UInteger
        Public biWidth As Integer
        Public biHeight As Integer
        Public biPlanes As Int16
        Public biBitCount As Int16
        Public biCompression As UInteger
        Public biSizeImage As UInteger
        Public biXPelsPerMeter As Integer
        Public biYPelsPerMeter As Integer
        Public biClrUsed As UInteger
        Public biClrImportant As UInteger
    End Structure
    ''' <summary>
    ''' Filled by AVIFileInfo, so field order and sizes must match the native AVIFILEINFO record.
    ''' Marshal.SizeOf tells the call how much to write.
    ''' </summary>
    Private Structure AviFileDetails
        Public dwMaxBytesPerSec As Integer
        Public dwFlags As Integer
        Public dwCaps As Integer
        Public dwStreams As Integer
        Public dwSuggestedBufferSize As Integer
        Public dwWidth As Integer
        Public dwHeight As Integer
        Public dwScale As Integer
        Public dwRate As Integer
        Public dwLength As Integer
        Public dwEditCount As Integer
        <VBFixedString(64), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=64)> Public szFileType As String
    End Structure
    ''' <summary>
    ''' Filled by AVIStreamInfo, so the same layout rule applies for AVISTREAMINFO.
    ''' </summary>
    Private Structure AviStreamDetails
        Public fccType As Integer
        Public fccHandler As Integer
        Public dwFlags As Integer
        Public dwCaps As Integer
        Public wPriority As Short
        Public wLanguage As Short
        Public dwScale As Integer
        Public dwRate As Integer
        Public dwStart As Integer
        Public dwLength As Integer
        Public dwInitialFrames As Integer
        Public dwSuggestedBufferSize As Integer
        Public dwQuality As Integer
        Public dwSampleSize As Integer
        Public rcFrame As Rectangle
        Public dwEditCount As Integer
        Public dwFormatChangeCount As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=64)> Public szName As String
    End Structure
    ''' <summary>
    ''' Packed to 14 bytes, because default packing would pad out the Integer fields.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Public Structure BITMAPFILEHEADER
        Public bfType As Short
        Public bfSize As Integer
        Public bfReserved1 As Short
        Public bfReserved2 As Short
        Public bfOffBits As Integer
    End Structure
    ''' <summary>
    ''' Unpacks a FourCC, low byte first: &amp;H44434241 gives "ABCD".
    ''' </summary>
    Public Function FourCCToString(ByVal value As Integer) As String
        Dim chars(0 To 3) As Char
        Try
            chars(0) = Convert.ToChar((value And &HFF))
            chars(1) = Convert.ToChar(((value >> 8) And &HFF))
            chars(2) = Convert.ToChar(((value >> 16) And &HFF))
            chars(3) = Convert.ToChar(((value >> 24) And &HFF))
        Catch
        End Try
        Return New String(chars)
    End Function
    ''' <summary>
    ''' Formats a non-negative count of seconds as hh:mm:ss, so 3725 gives "01:02:05". Hours above
    ''' 99 print with all their digits.
    ''' </summary>
    Public Function ConvertDuration(ByVal totalSeconds As Integer) As String
        Dim result As String = ""
        Try
            Dim hours As Integer = Math.Floor(totalSeconds / 3600)
            totalSeconds = totalSeconds - (hours * 3600)
            Dim minutes As Integer = Math.Floor(totalSeconds / 60)
            totalSeconds = totalSeconds - (minutes * 60)
            Dim seconds As Integer = totalSeconds
            If hours < 10 Then
                result = "0" & hours
            Else
                result = hours
            End If
            If minutes < 10 Then
                result &= ":0" & minutes
            Else
                result &= ":" & minutes
            End If
            If seconds < 10 Then
                result &= ":0" & seconds
            Else
                result &= ":" & seconds
            End If
        Catch
        End Try
        Return result
    End Function

End Module
