' Lists the COM Running Object Table and finds live objects in it by a fragment of their moniker
' display name. EnumerateROT is the only code here that reads the table. It takes a snapshot of
' each registered moniker's display name and object as RotEntry pairs. Each lookup calls it afresh
' and filters that snapshot with a lower-cased substring match. A Nothing snapshot means
' enumeration failed, and the lookups report that through an errors flag or a Nothing result.
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes

Public Module ROTUtil

    ''' <summary>
    ''' Pairs a moniker's display name with the object the table returned for it; the parameterless
    ''' constructor leaves both Nothing.
    ''' </summary>
    Public Class RotEntry

        Public Property ComObject As Object

        Public Property DisplayName As String

        Public Sub New()
        End Sub

        Public Sub New(displayName As String, comObject As Object)

            Me.DisplayName = displayName
            Me.ComObject = comObject

        End Sub

    End Class

    ''' <summary>
    ''' Declared as Sub, so the HRESULT of the native call is discarded and only the ByRef interface
    ''' reaches the caller.
    ''' </summary>
    <DllImport("Ole32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Sub CreateBindCtx(ByVal reserved As Integer, ByRef ppcb As IBindCtx)
    End Sub

    <DllImport("Ole32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Sub GetRunningObjectTable(ByVal reserved As Integer, ByRef prot As IRunningObjectTable)
    End Sub

    '''<summary>
    ''' Enumerate the running object table.
    '''</summary>
    Public Function EnumerateROT() As IEnumerable(Of RotEntry)

        ' Declared outside the Try so the Finally block can release whatever was obtained, even
        ' when a later step throws.
        Dim instances As IRunningObjectTable = Nothing
        Dim pEnum As IEnumMoniker = Nothing

        Try

            Dim itPtr As IntPtr = IntPtr.Zero
            Dim monikers(0) As IMoniker
            Dim pCtx As IBindCtx = Nothing

            GetRunningObjectTable(0, instances)

            instances.EnumRunning(pEnum)

            pEnum.Reset()

            Dim lResult = New List(Of RotEntry)

            ' Fetches one moniker per call; Next returns 0 (S_OK) while a moniker was fetched, so
            ' the loop stops at any other code.
            While (0 = pEnum.Next(1, monikers, itPtr))

                CreateBindCtx(0, pCtx)

                Dim pDisplayName As String = Nothing

                monikers(0).GetDisplayName(pCtx, Nothing, pDisplayName)

                Dim pObject As Object = Nothing

                instances.GetObject(monikers(0), pObject)

                lResult.Add(New RotEntry(pDisplayName, pObject))

                pCtx = Nothing

            End While

            Return lResult

        Catch ex As Exception

            ' Any failure yields Nothing rather than a partial list; callers test for Nothing to
            ' detect it.
            Return Nothing

        Finally

            InteropUtility.ReleaseComObject(Of IRunningObjectTable)(instances)
            InteropUtility.ReleaseComObject(Of IEnumMoniker)(pEnum)

        End Try

    End Function

    Public Function GetROTObjects(name As String, ByRef errors As Boolean) As IEnumerable(Of Object)

        Dim lIntrested As List(Of Object) = Nothing

        errors = False

        Try

            Dim l = ROTUtil.EnumerateROT()

            If l Is Nothing Then
                errors = True
                Return Nothing
            End If

            ' Both sides go through StringsUtil.SafeToLower, making this a case-insensitive
            ' substring test, e.g. "Doc" matches an entry displayed as "C:\Temp\MyDoc.txt".
            name = StringsUtil.SafeToLower(name)


            Dim intrestedInstances = From x In l
                                     Where StringsUtil.SafeToLower(x.DisplayName).Contains(name)
                                     Select x.ComObject

            ' ToList runs the query inside the Try; no match gives an empty list, while a failure
            ' leaves Nothing with errors set.
            lIntrested = intrestedInstances.ToList

        Catch ex As Exception
            errors = True
        End Try


        Return lIntrested

    End Function

    Public Function GetROTObjects(names As IEnumerable(Of String), ByRef errors As Boolean) As IEnumerable(Of Object)

        Dim lIntrested As List(Of Object) = Nothing

        errors = False

        Try

            Dim l = ROTUtil.EnumerateROT()

            If l Is Nothing Then
                errors = True
                Return Nothing
            End If

            lIntrested = New List(Of Object)

            ' Matches are appended per name, so an object matching two names appears twice; if a
            ' later name fails, errors is set but the entries gathered so far are still returned.
            For Each name In names

                name = StringsUtil.SafeToLower(name)

                Dim intrestedInstances = From x In l
                                         Where StringsUtil.SafeToLower(x.DisplayName).Contains(name)
                                         Select x.ComObject

                If intrestedInstances.Count <= 0 Then Continue For

                Dim l2 = intrestedInstances.ToList

                lIntrested.AddRange(l2)

            Next

        Catch ex As Exception
            errors = True
        End Try


        Return lIntrested

    End Function

    Public Function GetROTObject(name As String, ByRef errors As Boolean) As Object

        Dim lIntrested As Object = Nothing

        errors = False

        Try

            Dim l = ROTUtil.EnumerateROT()

            If l Is Nothing Then
                errors = True
                Return Nothing
            End If

            ' A Nothing name raises here; the Catch turns that into errors = True and a Nothing
            ' result.
            name = name.ToLower

            Dim intrestedInstances = From x In l
                                     Where StringsUtil.SafeToLower(x.DisplayName).Contains(name)
                                     Select x.ComObject

            ' First match in the table's enumeration order; Nothing for no match looks like
            ' failure except through errors.
            lIntrested = intrestedInstances.FirstOrDefault

        Catch ex As Exception
            errors = True
        End Try


        Return lIntrested

    End Function

    ''' <summary>
    ''' True or False for a completed search, Nothing when enumeration failed or the search threw.
    ''' </summary>
    Public Function IsObjectInROT(displayName As String) As Boolean?

        Try

            Dim l = ROTUtil.EnumerateROT()

            If l Is Nothing Then
                Return Nothing
            End If

            displayName = StringsUtil.SafeToLower(displayName)

            Dim intrestedInstances = From x In l
                                     Where StringsUtil.SafeToLower(x.DisplayName).Contains(displayName)
                                     Select x.ComObject

            Return (intrestedInstances.Count > 0)

        Catch ex As Exception
            Return Nothing
        End Try


    End Function

End Module
