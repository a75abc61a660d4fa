' Writes an object to an XML file with XmlSerializer and reads it back. Serialize first writes to
' a new temporary file. Only after a complete, flushed write does it delete the old target and
' copy the temporary file over it, so a failed serialization leaves the previous file as it was.
' Deserialize opens the file read-only and uses a reader that does not resolve external resources.
' Both pass extraTypes to XmlSerializer for types not reachable from the root type.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic
Imports System.Text

Public Module SerializationUtils

    Public Function Serialize(fileName As String, objToSerialize As Object) As Boolean
        Return SerializationUtils.Serialize(fileName, objToSerialize, Nothing)
    End Function

    Public Function Serialize(fileName As String, objToSerialize As Object, extraTypes As Type()) As Boolean

        Dim bRet As Boolean = False

        ' Gives False without throwing for a Nothing object or a Nothing or empty name, since VB
        ' compares Nothing as equal to "".
        If objToSerialize Is Nothing Then
            Return False
        End If

        If fileName = "" Then
            Return False
        End If

        VBNetUtility.DBG("Serialize: " & fileName)

30:
        ' GetTempFileName creates the file at once; the Finally block deletes it in every outcome.
        Dim tempFile As String = System.IO.Path.GetTempFileName()

        Dim ok As Boolean = False

        'Create an XmlWriter for creating the XML document
        Dim xw As XmlWriter = Nothing

        Try

50:
            Dim xwOptions As System.Xml.XmlWriterSettings = _GetXmlWriterSettings()

60:
            xw = XmlWriter.Create(tempFile, xwOptions)

            'Get a type object from the object to be serialized
            Dim t As Type = objToSerialize.GetType()

            Dim xs As XmlSerializer = Nothing

            If Not extraTypes Is Nothing Then
                'Create an XmlSerializer object
70:
                xs = New XmlSerializer(t, extraTypes)
            Else
                'Create an XmlSerializer object
80:
                xs = New XmlSerializer(t)
            End If

90:
            'Serialize Object
            xs.Serialize(xw, objToSerialize)

100:
            xw.Flush()
            ' Set only after Flush, so the target is replaced only when the whole document was
            ' written.
            ok = True

        Catch ex As Exception

            VBNetUtility.DBG("Problems serializing " & fileName & " Exception: " & ex.ToString)

            ok = False

            ' The Finally block runs before this propagates, deleting the temp file and leaving
            ' the target untouched; callers get the exception, not False.
            Throw

        Finally

            If Not xw Is Nothing Then
                xw.Close()
                xw = Nothing
            End If

            If ok Then

                If VBNetUtility.FileExist(fileName) Then
150:
                    FileIOUtil.SafeKill(fileName)
                End If

160:
                File.Copy(tempFile, fileName, True)

                bRet = True

            End If

            FileIOUtil.SafeKill(tempFile)

        End Try

        Return bRet

    End Function

    Public Function Deserialize(fileName As String, objType As Type) As Object
        Return Deserialize(fileName, objType, Nothing)
    End Function

    Public Function Deserialize(fileName As String, objType As Type, extraTypes As Type()) As Object

        Dim obj As Object = Nothing

        ' An empty name or a missing file gives Nothing; past this point, failures throw instead.
        If fileName = "" Then
            Return Nothing
        End If

        If Not VBNetUtility.FileExist(fileName) Then
            Return Nothing
        End If

        'File Exists, deserialize and Exit
        Using fs As New FileStream(fileName, FileMode.Open, FileAccess.Read)

            Try

                'Create an XmlSerializer object
                Dim xs As XmlSerializer = Nothing

                If extraTypes IsNot Nothing Then
                    'Create an XmlSerializer object
30:
                    xs = New XmlSerializer(objType, extraTypes)
                Else
                    'Create an XmlSerializer object
40:
                    xs = New XmlSerializer(objType)
                End If

70:
                Dim reader As New System.Xml.XmlTextReader(fs)
                ' With no resolver, the reader does not fetch external resources such as a DTD the
                ' file refers to.
                reader.XmlResolver = Nothing

80:
                obj = xs.Deserialize(reader)

            Catch ex As Exception

                Throw

            Finally

                fs.Close()

            End Try

            Return obj

        End Using

    End Function

    ''' <summary>
    ''' UTF-8 output, indented three spaces per level.
    ''' </summary>
    Private Function _GetXmlWriterSettings() As XmlWriterSettings

        Dim settings As New XmlWriterSettings

        settings.Encoding = Encoding.UTF8
        settings.Indent = True
        settings.IndentChars = "   "

        Return settings

    End Function

End Module
