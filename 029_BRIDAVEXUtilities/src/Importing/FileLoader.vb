' Splits a space-separated filter string into patterns and passes them to FileServer.RecurseTree,
' which fills the caller's dictionary or collection with files found under a folder. Both
' RecurseTree overloads return an empty string on success and, on any exception, a localized
' "cannot read folder" message containing the path.
Imports CADTeam.Common
Imports CADTeam.Base
Imports BRIDAVEX.Base

Namespace Importing
Friend Class FileLoader

    ''' <summary>
    ''' Example: "*.dwg  *.dxf" splits on single spaces into "*.dwg", "", "*.dxf", and the empty
    ''' piece is dropped.
    ''' </summary>
    Private Shared Function Return_Filter_Coll(ByVal filter As String) As Collection

        If filter Is Nothing Then Return Nothing
        Dim t_aReturnValue As New Collection
        Dim t_asFilter() As String = filter.Split(CChar(" "))
        For t_iIndex As Integer = 0 To t_asFilter.GetUpperBound(0)
            ' A lone "*" anywhere returns Nothing for the whole filter, even if other patterns are
            ' listed.
            If Trim$(t_asFilter(t_iIndex)) = "*" Then
                'Handle special cases to enable searching...
                Return Nothing
            End If
            If t_asFilter(t_iIndex).Trim <> "" Then
                ' Added without a key, so a repeated pattern is kept twice rather than rejected.
                t_aReturnValue.Add(t_asFilter(t_iIndex).Trim, Nothing, Nothing, Nothing)
            End If
        Next

        Return t_aReturnValue

    End Function

    ''' <summary>
    ''' wrapper, to strongly define a type
    ''' </summary>
    Public Shared Function RecurseTree(ByVal strPath As String, _
    ByVal bWithFullPath As Boolean, _
    ByVal bIncludeSubdir As Boolean, _
    ByRef sdResultFiles As Dictionary(Of String, String), _
    Optional ByVal sDocFilter As String = Nothing) As String

        Try
            FileServer.RecurseTree(strPath, bWithFullPath, bIncludeSubdir, sdResultFiles, FileLoader.Return_Filter_Coll(sDocFilter))
            Return ("")
        Catch ex As Exception
            Return (String.Format(Singleton(Of LRS).Instance("dbaCannotReadFolder", "#<dbaCannotReadFolder>"), strPath))
        End Try

    End Function

    Public Shared Function RecurseTree(ByVal strPath As String, _
        ByVal bWithFullPath As Boolean, _
        ByVal bIncludeSubdir As Boolean, _
        ByRef clResultFiles As Collection, _
        Optional ByVal sDocFilter As String = Nothing) As String

        Try

            FileServer.RecurseTree(strPath, bWithFullPath, bIncludeSubdir, clResultFiles, FileLoader.Return_Filter_Coll(sDocFilter))
            Return ("")

        Catch ex As Exception

            Return (String.Format(Singleton(Of LRS).Instance("dbaCannotReadFolder", "#<dbaCannotReadFolder>"), strPath))

        End Try

    End Function

End Class
End Namespace
