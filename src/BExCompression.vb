#Region "Imports statements"
Option Explicit On
Option Strict On
#End Region

Imports System.IO

''' <summary>
''' This class offers the compression methods.
''' compression facility is implemented in java as a subclass of InflaterInputStream. 
''' </summary>
Public Class BExCompression
    ''' <summary>
    ''' One megabyte (1048576 bytes), used as the gzip buffer size in both directions and as the
    ''' chunk size of each read in DeCompress.
    ''' </summary>
    Private Const cBufferLength As Integer = 1048576
    ''' <summary>
    ''' Checks if there is support for compression
    ''' </summary>
    Public Shared ReadOnly Property SupportsCompression() As Boolean
        Get
            ' Compressing an empty string is enough to load the J# runtime. If that runtime
            ' cannot be found, the call fails with FileNotFoundException. Any other exception
            ' is not caught here and reaches the caller.
            Try
                Compress("")
                Return True
            Catch oEx As FileNotFoundException
                Diagnostics.Trace.WriteLine("BExCompression.SupportsCompression: Compression NOT supported" & vbCrLf & oEx.Message)
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Compress a <code>String</code>,
    ''' except that other compression algorithms are allowed.
    ''' </summary>
    ''' <param name="iString">uncompressed String</param>
    ''' <returns>compressed String</returns>
    '''  <remarks>
    ''' We use base64 encoding for compacting the byte array 
    ''' into a String. The reason why this seems ok in an XML string 
    ''' is mainly due to the fact that we do not use it to sign a DOM.
    ''' </remarks>
    Public Shared Function Compress(ByVal iString As String) As String
        Dim outputArray As Byte()        'unsigned byte array  0...255
        Dim returnString As String 'Base64 string 
        Dim t As Long = DateTime.Now.Ticks

        Dim arrayOutputStream As New java.io.ByteArrayOutputStream
        Dim zout As New java.util.zip.GZIPOutputStream(arrayOutputStream, cBufferLength)

        ' DeCompress turns bytes back into text with the matching convertToString, so these
        ' two helpers must stay paired.
        Dim inputArray() As SByte = com.ms.vjsharp.struct.JavaStructMarshalHelper.convertToByteArray(iString)
        zout.write(inputArray, 0, inputArray.Length)
        zout.finish()
        zout.deflate()
        zout.close()

        inputArray = arrayOutputStream.toByteArray()

        '=== convert signed byte array to unsigned byte array ===
        ReDim outputArray(inputArray.Length - 1)
        ' BlockCopy keeps the raw bits, so a signed -1 becomes 255 and -128 becomes 128.
        Buffer.BlockCopy(inputArray, 0, outputArray, 0, outputArray.Length)


        '=== convert byte array to base64 string 
        returnString = Convert.ToBase64String(outputArray)
        Diagnostics.Trace.WriteLine("BExCompression.Compress: " & ((DateTime.Now.Ticks - t) / 100000).ToString & "s")
        Return returnString
    End Function

    ''' <summary>
    ''' De-compress a <code>String</code>.  
    ''' Reads the compressed string from bytArr, de-compresses it and converts it to a uncompressed java string.
    ''' </summary> 
    ''' <param name="iString">compressed String</param>
    ''' <returns>uncompressed String</returns>
    Public Shared Function DeCompress(ByVal iString As String) As String
        Dim outputArray As Byte()
        Dim inputArray() As SByte
        Dim returnString As String
        Dim zin As java.util.zip.GZIPInputStream
        Dim passCount As Integer
        Dim bytesRead As Integer
        Dim arrayOutputStream As java.io.ByteArrayOutputStream
        Dim returnArray() As SByte
        Dim t As Long = DateTime.Now.Ticks

        '=== convert Base64 string to outputstream_array
        outputArray = Convert.FromBase64String(iString)
        '=== convert unsigned byte array to signed byte array ====
        ReDim inputArray(outputArray.Length - 1)
        ' This is the reverse of the copy in Compress, so 255 becomes -1 again.
        Buffer.BlockCopy(outputArray, 0, inputArray, 0, outputArray.Length)

        '=== convert signed byte array to uncompressed string ====           
        zin = New java.util.zip.GZIPInputStream(New java.io.ByteArrayInputStream(inputArray), cBufferLength)
        arrayOutputStream = New java.io.ByteArrayOutputStream

        ' The loop ends at end of stream, where the read returns -1 and nothing is written.
        While Not zin.eos
            ' A fresh buffer is allocated on every pass.
            ReDim returnArray(cBufferLength - 1)
            bytesRead = zin.read(returnArray, 0, cBufferLength)
            If bytesRead > 0 Then arrayOutputStream.write(returnArray, 0, bytesRead)

            Diagnostics.Trace.WriteLine("BExCompression.DeCompress:" & passCount & ":" & bytesRead.ToString)
            Diagnostics.Trace.Flush()

            passCount = passCount + 1
        End While
        zin.close()

        returnString = com.ms.vjsharp.struct.JavaStructMarshalHelper.convertToString(arrayOutputStream.toByteArray())

        Diagnostics.Trace.WriteLine("BExCompression.Decompress: " & ((DateTime.Now.Ticks - t) / 100000).ToString & "s")
        Return returnString
    End Function

End Class
