Imports System.Runtime.InteropServices
Imports SolidEdge.Framework.Interop

''' <summary>
''' Handles the host's command callbacks for the add-in and holds the application and add-in
''' references that Dispose releases.
''' </summary>
Friend Class Commands
    Implements IDisposable
    Implements SolidEdge.Framework.Interop.ISEAddInEvents
    Public m_SEapp As SolidEdge.Framework.Interop.Application
    Public m_myAddIn As SolidEdge.Framework.Interop.AddIn
#Region " IDisposable Support "
    ' Detect redundant calls
    Private disposedValue As Boolean = False

    ' Implementation of IDisposable

    ' Do not change, add cleanup code to Dispose (disposing As Boolean)
    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        ' Errors during release are ignored, and disposedValue is still set, so a second call does
        ' nothing.
        On Error Resume Next
        If Not Me.disposedValue Then
            If disposing Then
                If m_SEapp IsNot Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_SEapp)
                    m_SEapp = Nothing
                End If
                If m_myAddIn IsNot Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_myAddIn)
                    m_myAddIn = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Do not change, add cleanup code to Dispose(disposing As Boolean)
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    Public Sub OnCommand(ByVal nCmdID As Integer) Implements SolidEdge.Framework.Interop.ISEAddInEvents.OnCommand
        ' With On Error Resume Next, a failing part command does not stop the method, so the reset
        ' of strStandardType and the restore of the start environment below still run.
        On Error Resume Next
        Dim objStartEnviron As Object = Nothing
        ' Value written to the start-environment setting only while this command runs.
        Dim objSyncOrdered As Object = 2
        Dim getObject As Object = Nothing
        Dim is3DReadOnly As Boolean = False

        Dim objIndirectFiles As Object = Nothing
        Dim is3DIndirectFilesReadonly As Boolean = False
        If (m_SEapp IsNot Nothing) Then
            'Please Add the global Parametrs  for Modeling Mode Based on the 2D/3D
            m_SEapp.GetGlobalParameter(ApplicationGlobalConstants.seApplicationGlobalStartEnvironmentSyncOrOrdered, objStartEnviron)
            ' The host's current setting was read into objStartEnviron just above, so it can be
            ' put back after the command.
            m_SEapp.SetGlobalParameter(ApplicationGlobalConstants.seApplicationGlobalStartEnvironmentSyncOrOrdered, objSyncOrdered)
            'Is SElected file 3D Readonly or not
            m_SEapp.GetGlobalParameter(ApplicationGlobalConstants.seApplicationGlobalOpenAsReadOnly3DFile, getObject)
            ' If getObject is still Nothing, Convert.ToBoolean returns False and the file is
            ' treated as writable.
            is3DReadOnly = Convert.ToBoolean(getObject)

            m_SEapp.GetGlobalParameter(ApplicationGlobalConstants.seApplicationGlobalOpenAsReadOnly3DFile_IndirectFiles, objIndirectFiles)
            is3DIndirectFilesReadonly = Convert.ToBoolean(objIndirectFiles)
            ' Either read-only option, for the file itself or for its indirect files, stops the
            ' command before any part is started or updated; the start environment is put back
            ' and the next command starts a new part, as after a command that ran.
            If is3DReadOnly Or is3DIndirectFilesReadonly Then
                MsgBox(ReadOnlyErrString, vbCritical, Edit_ER)
                strStandardType = 0
                m_SEapp.SetGlobalParameter(ApplicationGlobalConstants.seApplicationGlobalStartEnvironmentSyncOrOrdered, objStartEnviron)
                Return
            End If


        End If

        ' An empty value is replaced by 0 so the CShort checks below take the Start branch.
        ' stdChoosen falls back to 2 only when it was also left at 0.
        If strStandardType = "" Then
            strStandardType = 0
            If stdChoosen = 0 Then stdChoosen = 2
        End If

        ' For each command ID, a nonzero strStandardType updates the selected part with that
        ' value, and zero starts a new part with stdChoosen. An ID outside 1 to 13 matches no
        ' case, and only the cleanup below runs.
        SEERCommon.SEERIOProperties.Standard = If(CShort(strStandardType) <> 0, CShort(strStandardType), stdChoosen)
        Select Case (nCmdID)
            Case 1          ' SHAFT Component
                Dim clShaft As New Shaft.clsShaft
                If CShort(strStandardType) <> 0 Then
                    ' Updation of a Shaft
                    clShaft.UpdateShaft(strStandardType)
                Else
                    clShaft.StartShaft(stdChoosen)
                End If
            Case 2          ' CAM Component
                Dim clCam As New Cam.clsCams
                If CShort(strStandardType) <> 0 Then
                    ' Updation of a CAM
                    clCam.UpdateCams(strStandardType)
                Else
                    clCam.StartCams(stdChoosen)
                End If
            Case 3          ' SPUR GEAR Component
                Dim clSpurGear As New SpurGear.clsSpurGear
                If CShort(strStandardType) <> 0 Then
                    ' Updation of the Spur gear
                    clSpurGear.UpdateSpurGear(CShort(strStandardType))
                Else
                    clSpurGear.StartSpurGear(stdChoosen)
                End If
            Case 4          ' Bevel Gear Component
                Dim clBevelGear As New BevelGear.clsBevelGear
                If CShort(strStandardType) <> 0 Then
                    ' Updation of the Bevel gear

                    clBevelGear.UpdateBevelGear(CShort(strStandardType))
                Else
                    clBevelGear.StartBevelGear(stdChoosen)
                End If
            Case 5          ' Worm Gear Component
                Dim clWormGear As New WormGear.clsWormGear
                If CShort(strStandardType) <> 0 Then
                    ' Updation of the Worm gear

                    clWormGear.UpdateWormGear(strStandardType)
                Else
                    clWormGear.StartWormGear(stdChoosen)
                End If
            Case 6          ' Rack Gear Component
                Dim clRackGear As New RackGear.clsRackGear
                If CShort(strStandardType) <> 0 Then
                    ' Updation of the Rack gear

                    clRackGear.UpdateRackGear(CShort(strStandardType))
                Else
                    clRackGear.StartRackGear(stdChoosen)
                End If
            Case 7          ' CHAINS
                Dim clChains As New Chain.clsChains
                If CShort(strStandardType) <> 0 Then
                    ' Updation of a Chain
                    clChains.UpdateChains(strStandardType)
                Else
                    clChains.StartChains(stdChoosen)
                End If
            Case 8          ' COMPRESSION SPRING Component
                Dim clsCompressionSpring As New CompressionSpring.clsCompressionSpring32
                If CShort(strStandardType) <> 0 Then
                    ' Updation of a Compression Spring
                    clsCompressionSpring.UpdateCompressionSpring(CShort(strStandardType))
                Else
                    clsCompressionSpring.StartCompressionSpring(stdChoosen)
                End If
            Case 9          ' EXTENSION SPRING Component
                Dim clsExtensionSpring As New ExtensionSpring.ClsExtensionSpring
                If CShort(strStandardType) <> 0 Then
                    ' Updation of a Extension Spring
                    clsExtensionSpring.UpdateExtensionSpring(CShort(strStandardType))
                Else
                    clsExtensionSpring.StartExtensionSpring(stdChoosen)
                End If
            Case 10         ' SYNCHRONOUS BELT
                Dim clsSyncBelt As New SyncBelt.clsSyncBelt
                If CShort(strStandardType) <> 0 Then
                    ' Updation of a Synchronous Belt
                    clsSyncBelt.UpdateSyncBelt(CShort(strStandardType))
                Else
                    clsSyncBelt.StartSyncBelt(stdChoosen)
                End If
            Case 11         ' V-BELT
                Dim clsVBelt As New VBelt.clsVBelt
                If CShort(strStandardType) <> 0 Then
                    ' Updation of a V-Belt
                    clsVBelt.UpdateVBelt(CShort(strStandardType))
                Else
                    clsVBelt.StartVBelt(stdChoosen)
                End If
            Case 12         ' BEAMS component
                Dim clsBeam As New Beam.clsBeams
                If CShort(strStandardType) <> 0 Then
                    ' Updation of a Beam
                    clsBeam.UpdateBeams(CShort(strStandardType))
                Else
                    clsBeam.StartBeams(stdChoosen)
                End If
            Case 13         ' COLUMNS
                Dim clCol As New Column.clsColumns
                If CShort(strStandardType) <> 0 Then
                    clCol.UpdateColumns(CShort(strStandardType))
                Else
                    clCol.StartColumns(stdChoosen)
                End If
        End Select
        ' Cleared after every command so the next command starts a new part unless strStandardType
        ' is set again before it.
        strStandardType = 0
        'Set Modling Mode Based On the 2D/3D
        If (m_SEapp IsNot Nothing) Then
            ' Puts back the start environment saved before the command.
            m_SEapp.SetGlobalParameter(ApplicationGlobalConstants.seApplicationGlobalStartEnvironmentSyncOrOrdered, objStartEnviron)
        End If
    End Sub

    ''' <summary>
    ''' Required by ISEAddInEvents; this add-in supplies no command help.
    ''' </summary>
    Public Sub OnCommandHelp(ByVal hFrameWnd As Integer, ByVal uHelpCommand As Integer, ByVal nCmdID As Integer) Implements SolidEdge.Framework.Interop.ISEAddInEvents.OnCommandHelp
        'do nothing
    End Sub

    ''' <summary>
    ''' Required by ISEAddInEvents; the ByRef flags, menu text and bitmap ID are left as the host
    ''' passed them.
    ''' </summary>
    Public Sub OnCommandUpdateUI(ByVal nCmdID As Integer, ByRef lCmdFlags As Integer, ByRef MenuItemText As String, ByRef nIDBitmap As Integer) Implements SolidEdge.Framework.Interop.ISEAddInEvents.OnCommandUpdateUI
        'do nothing
    End Sub

End Class
