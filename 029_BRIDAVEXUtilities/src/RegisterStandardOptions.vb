' Persists import options as XML in the temp directory, in a file named after the database server
' and database. A progress number is kept in a companion .pos file. Write and Read round-trip the
' public fields through XmlSerializer, and Read falls back to defaults on any error.
Imports BRIDAVEX.Base
Imports System.Xml.Serialization
Imports System.IO

Public Class RegisterStandardOptions

    Public Files() As String
    ''' <summary>
    ''' Also stays 1 when the XML has no FileStart element, because the deserializer starts from a
    ''' new instance.
    ''' </summary>
    Public FileStart As Integer = 1
    Public CheckVer As Boolean
    Public Scanlinks As Boolean
    Public Log As Boolean
    Public Update As Boolean
    Public MultiPart As Boolean


    Public Sub Write(Optional ByVal xml As String = Nothing)
        If xml Is Nothing Then
            xml = DefaultXmlPath
        End If
        Dim s As New XmlSerializer(GetType(RegisterStandardOptions))
        ' Create the file.
        Dim writer As New StreamWriter(xml)
        s.Serialize(writer, Me)
        writer.Close()
    End Sub

    Public Shared Function Read(Optional ByVal xml As String = Nothing) As RegisterStandardOptions
        If xml Is Nothing Then
            xml = DefaultXmlPath
        End If

        Try

            Dim s As New XmlSerializer(GetType(RegisterStandardOptions))
            Using reader As New StreamReader(xml)
                Return CType(s.Deserialize(reader), RegisterStandardOptions)
            End Using

        Catch ex As Exception
            ' A missing file, an unreadable path or malformed XML all yield a new instance with
            ' default values.
            Return New RegisterStandardOptions
        End Try
    End Function


    Public Shared ReadOnly Property DefaultFilename As String
        Get
            ' Backslashes and slashes become underscores so the result is one file name. For
            ' example, server SRV\SQL and database Parts give
            ' RegisterStandardOptions_SRV_SQL_Parts.
            Return ("RegisterStandardOptions_" & Settings.DBServer & "_" & Settings.DBName).Replace("\", "_").Replace("/", "_")
        End Get
    End Property

    Public Shared ReadOnly Property DefaultXmlPath As String
        Get
            Return FileServer.BuildPath(FileServer.GetTempDirectory(), DefaultFilename & ".xml")
        End Get
    End Property

    Public Shared ReadOnly Property DefaultPosPath As String
        Get
            Return FileServer.BuildPath(FileServer.GetTempDirectory(), DefaultFilename & ".pos")
        End Get
    End Property


    Public Shared Sub DeleteDefaultFiles()
        FileServer.DeleteFile(DefaultXmlPath, True)
        FileServer.DeleteFile(DefaultPosPath, True)
    End Sub

    ''' <summary>
    ''' Reads 0 when the .pos file is missing or holds no integer. Write errors are ignored, so the
    ''' stored value can stay unchanged.
    ''' </summary>
    Public Shared Property ProgressPosition As Integer
        Get
            Try
                Return CInt(FileServer.ReadFromTextFile(DefaultPosPath, 8))
            Catch ex As Exception
                Return 0
            End Try
        End Get
        Set(ByVal value As Integer)
            Try
                FileServer.WriteToTextFile(DefaultPosPath, value, False, 8)
            Catch ex As Exception
            End Try
        End Set
    End Property
End Class
