Imports System.Reflection
Imports System.Runtime.InteropServices.ComTypes

''' <summary>
''' Tracks COM event connections made through connection points and keeps each cookie, so the same
''' implementor and interface pair can be unadvised later.
''' </summary>
Module EventManager
    ''' <summary> List of Event Interface Connection structures </summary>
    Private connectionList As New List(Of EventInterfaceConnection)

    ''' <summary> Advise to the object for the event interface </summary>
    ''' <param name="objEventImplementor"> Class implementing event interface</param>
    ''' <param name="eventInterface"> Event Interface</param>
    ''' <param name="objConnectionPointContainer"> Connection point container from the object sending the events</param>
    ''' <remarks></remarks>
    Public Sub AddEventInterfaceConnection( _
            ByRef objEventImplementor As Object, _
            ByVal eventInterface As System.Type, _
            ByRef objConnectionPointContainer As Object)

        Dim icpContainer As IConnectionPointContainer
        Dim eiFconnection As EventInterfaceConnection

        ' Create list
        If connectionList Is Nothing Then
            connectionList = New List(Of EventInterfaceConnection)
        End If

        ' Make sure to do it once
        SyncLock connectionList
            ' A pair already in the list is not advised again. Entries are added only after Advise
            ' succeeds, so a failed attempt can be repeated.
            For Each conInf As EventInterfaceConnection In connectionList
                If (conInf.obj.Equals(objEventImplementor) = True) And _
                        (conInf.eventInterface.Equals(eventInterface) = True) Then
                    Exit Sub
                End If
            Next

            eiFconnection = New EventInterfaceConnection

            ' Save the implementing object 
            eiFconnection.obj = objEventImplementor

            ' Save the event interface
            eiFconnection.eventInterface = eventInterface

            ' Any failure here, including a container that does not implement
            ' IConnectionPointContainer, is swallowed and nothing is added to the list.
            Try
                icpContainer = CType(objConnectionPointContainer, IConnectionPointContainer)
                If (icpContainer IsNot Nothing) Then
                    ' Get connection point for the event interface
                    icpContainer.FindConnectionPoint(eventInterface.GUID, eiFconnection.connectionPoint)

                    If Not (eiFconnection.connectionPoint Is Nothing) Then
                        ' Advise
                        eiFconnection.connectionPoint.Advise(eiFconnection.obj, eiFconnection.cookie)

                        ' Add connection to the list
                        connectionList.Add(eiFconnection)
                    End If
                End If
            Catch ex As Exception
            End Try


        End SyncLock
    End Sub

    ''' <summary> Unadvise to the object for the event interface </summary>
    ''' <param name="objEventImplementor"> Class implementing event interface</param>
    ''' <param name="eventInterface"> Event Interface</param>
    ''' <remarks></remarks>
    Public Sub RemoveEventInterfaceConnection(ByRef objEventImplementor As Object, ByVal eventInterface As System.Type)
        If Not (connectionList Is Nothing) Then
            SyncLock connectionList
                ' Walks backward so RemoveAt does not shift entries that are still to be checked.
                For i As Integer = connectionList.Count - 1 To 0 Step -1
                    ' Entries whose cookie is -1 are left in the list and are not unadvised.
                    If (connectionList(i).obj.Equals(objEventImplementor) = True) And _
                            (connectionList(i).eventInterface.Equals(eventInterface) = True) And _
                            Not (connectionList(i).cookie = -1) Then

                        'Unadvise
                        connectionList(i).connectionPoint.Unadvise(connectionList(i).cookie)

                        ' Remove from list
                        connectionList.RemoveAt(i)
                    End If
                Next
            End SyncLock
        End If
    End Sub
    ''' <summary> Class represting Event Interface Connection structure </summary>
    Private Structure EventInterfaceConnection
        Public obj As Object
        Public eventInterface As System.Type
        Public connectionPoint As IConnectionPoint
        ''' <summary>
        ''' Value returned by Advise; Unadvise needs it to end this connection.
        ''' </summary>
        Public cookie As Integer
    End Structure
End Module
