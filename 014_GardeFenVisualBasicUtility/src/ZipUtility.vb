Imports System
Imports System.IO
Imports System.IO.Compression
Imports System.Text

''' <summary> Module for compressing and expanding data, string related </summary>
Public Module ZipUtility

#Region "Compression Engines"

    ''' <summary>
    ''' Method makes use of System.IO.Compression.GZipStream to compress any string
    ''' 
    ''' </summary>
    ''' <param name="value">The string to compress.</param>
    ''' <returns>Returns the compressed string</returns>
    Public Function zipString(ByVal value As String) As String
        Dim inblock() As Byte = System.Text.Encoding.UTF8.GetBytes(value)
        Using ms As MemoryStream = New MemoryStream()

            Using s As GZipStream = New GZipStream(ms, CompressionMode.Compress, True)
                ' we compress the data
                s.Write(inblock, 0, inblock.Length)
            End Using
            ms.Position = 0

            Dim outdata As Byte() = New Byte(CInt(ms.Length)) {}
            ms.Read(outdata, 0, outdata.Length)
            Dim outblock As Byte() = New Byte(outdata.Length + 4) {}

            Buffer.BlockCopy(outdata, 0, outblock, 4, outdata.Length)
            Buffer.BlockCopy(BitConverter.GetBytes(inblock.Length), 0, outblock, 0, 4)
            ms.Close()
            Return Convert.ToBase64String(outblock)
        End Using
    End Function

    ''' <summary>
    ''' Method makes use of System.IO.Compression.GZipStream to decompress any string
    ''' 
    ''' </summary>
    ''' <param name="value">The string to decompress.</param>
    ''' <returns>Returns the decompress string</returns>
    Public Function unzipString(ByVal value As String) As String

        Dim inblock As Byte() = Convert.FromBase64String(value)
        Using ms As MemoryStream = New MemoryStream()

            ms.Write(inblock, 4, inblock.Length - 4)

            Dim insize As Integer = BitConverter.ToInt32(inblock, 0)
            If insize < 0 Then
                Throw New Exception("Expecting buffer length in first 4-byte of data")
            End If
            Dim outblock As Byte() = New Byte(insize) {}

            ms.Position = 0
            Using s As GZipStream = New GZipStream(ms, CompressionMode.Decompress)
                ' we decompress the data
                Dim offset As Integer = 0
                Dim count As Integer
                Do
                    count = s.Read(outblock, offset, outblock.Length - offset)
                    offset += count
                Loop While count > 0 AndAlso offset < outblock.Length
            End Using

            ' trim any trailing \0 (pehaps overkill)
            While outblock.Length > 0 AndAlso outblock(outblock.Length - 1) = 0
                ReDim Preserve outblock(outblock.Length - 2)
            End While

            ms.Close()
            Return System.Text.Encoding.UTF8.GetString(outblock)
        End Using

    End Function

    ''' <summary>
    ''' Method makes use of System.IO.Compression.GZipStream to compress any string (Simple form)
    ''' </summary>
    ''' <param name="value">The string to compress.</param>
    ''' <returns>Returns the compressed string</returns>
    Public Function zipStringStd(ByVal value As String) As String
        If value = "" Then Return ""
        Dim compressedString As String = String.Empty

        Using msCompressedData As New MemoryStream
            Using gsCompressedData As New GZipStream(msCompressedData, CompressionMode.Compress, True)
                Using msUncompressedData As New MemoryStream(System.Text.Encoding.UTF8.GetBytes(value))
                    msUncompressedData.CopyTo(gsCompressedData)
                End Using
            End Using
            compressedString = Convert.ToBase64String(msCompressedData.ToArray())
        End Using

        Return compressedString
    End Function

    ''' <summary>
    ''' Method makes use of System.IO.Compression.GZipStream to decompress any string (Simple form)
    ''' </summary>
    ''' <param name="value">The string to decompress.</param>
    ''' <returns>Returns the decompressed string</returns>
    Public Function unzipStringStd(ByVal value As String) As String

        If value = "" Then Return ""

        Dim decompressedString As String = String.Empty

        Using msCompressedData As New MemoryStream(Convert.FromBase64String(value))
            Using gsCompressedData As New GZipStream(msCompressedData, CompressionMode.Decompress)
                Using msUncompressedData As New MemoryStream
                    gsCompressedData.CopyTo(msUncompressedData)
                    decompressedString = System.Text.Encoding.UTF8.GetString(msUncompressedData.ToArray())
                End Using
            End Using
        End Using

        Return decompressedString

    End Function

    ''' <summary> 
    ''' Method decompresses a string encoded with a DeflateStream CompressionMode.Compress Attivation
    ''' </summary>
    ''' <param name="value">The string value that come from Deflate compression.</param>
    ''' <param name="file">The temporary file where to save zipped string.</param>
    ''' <returns>Returns the size of the unziped file. </returns>
    Public Function deflateStringToFile(ByVal value As String, ByVal file As String) As Integer

        Dim compressedBytes As Byte() = Convert.FromBase64String(value)
        Dim size As Integer
        Using fs As FileStream = New FileStream(file, FileMode.Create)
        Using memoryStream As MemoryStream = New MemoryStream(compressedBytes)

            ' skip the zlib header information
            '   2 bytes: CMF, FLG
            memoryStream.Position = 0
            memoryStream.ReadByte()
            memoryStream.ReadByte()
            '
            ' DONOT skip the zlib fotter, since it is not present
            '
            Using decompressor As DeflateStream = New DeflateStream(memoryStream, CompressionMode.Decompress)
                Dim sr As StreamReader = New StreamReader(decompressor)
                size = CopyStreamTo(sr.BaseStream, fs)
                fs.Flush()
                fs.Close()
            End Using
        End Using
        End Using
        Return size
    End Function

#End Region


#Region "Encoding and Decoding functions"

    ''' <summary>
    ''' Method encoding the string in the UTF8 Standard
    ''' 
    ''' </summary>
    ''' <param name="value">The string value to encoding.</param>
    ''' <returns>Returns the encoded string</returns>
    Public Function EncodeStringToBase64(ByVal value As String) As String
        Return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(value))
    End Function

    ''' <summary>
    ''' Method decode a base64 String
    ''' 
    ''' </summary>
    ''' <param name="value">The Base64 string value to decode.</param>
    ''' <returns>Returns the decoded string</returns>
    Public Function DecodeBase64ToString(ByVal value As String) As String
        Dim encodedBytes() As Byte
        encodedBytes = Convert.FromBase64String(value)
        Return System.Text.Encoding.UTF8.GetString(encodedBytes)
    End Function

    ''' <summary>
    ''' Method decode a base64 String to a Byte Array
    ''' 
    ''' </summary>
    ''' <param name="value">The Base64 string value to convert to ByteArray.</param>
    ''' <returns>Returns the decoded array of bytes</returns>
    Public Function DecodeBase64ToByteArray(ByVal value As String) As Byte()
        Return Convert.FromBase64String(value)
    End Function
#End Region


#Region "Support function - Move contents of Stream src to Stream dest"

    ''' <summary>
    ''' Supporting procedure that move the content of  a stream to other. 
    ''' 
    ''' </summary>
    ''' <param name="src">The source Stream.</param>
    ''' <param name="dest">The destination Stream.</param>
    ''' <returns>Returns the number of moved bytes</returns>
    Public Function CopyStreamTo(ByVal src As Stream, ByVal dest As Stream) As Integer

        Dim count, total As Integer
        Dim buffer(65535) As Byte

        Do
            count = src.Read(buffer, 0, buffer.Length)
            If count > 0 Then
                dest.Write(buffer, 0, count)
                total = total + count
            End If
        Loop While count > 0

        Return total

    End Function

#End Region


End Module
