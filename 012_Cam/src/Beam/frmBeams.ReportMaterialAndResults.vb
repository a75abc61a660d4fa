' Builds the material and results sections of the beam report by appending to two caller-owned
' arrays: a subsection list and a row list. Each builder fills the subsection slot at the array's
' current upper bound and then grows that array by one. It writes its rows from lRowsStartIndex
' upward, growing lRows by one after each row, so both arrays end with a spare slot for the next
' builder. The index of the last row written is returned through lRowsLastIndex. Material data
' comes either from the form's own values or from the properties of the active Solid Edge
' document, and results come from mBeams after a recalculation.
Option Strict Off
Option Explicit On

Imports SEER.Model
Imports SEERCommon
Imports AxSELISTCTRLXLib
Imports SELISTCTRLXLib
Imports SEERBase.Calculations.Beams
Imports SEER.Calculations
Imports SEERBase.Model

Namespace Beam
Partial Friend Class frmBeams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds one material subsection with four rows: the chosen material name, both moduli in MPa
    ''' and the specific mass in kg/m3. lRows must already hold an element at lRowsStartIndex. With
    ''' a start of 10 it fills rows 10 to 13, sets lRowsLastIndex to 13 and leaves a spare slot at
    ''' 14.
    ''' </summary>
    Private Sub InitializeReportFor_MaterialDT(ByRef lSubSection() As SEERReportClass.SubSectionStructure, ByRef lRows() As SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Dim CurrentSubSectionIndex As Integer
        Dim RowIndex As Integer

        ' The last subsection slot is the spare one left by the previous builder; it is filled
        ' here, and a new spare is added below.
        CurrentSubSectionIndex = UBound(lSubSection)

        With lSubSection(CurrentSubSectionIndex)
            .SubSectionHeading = ""
            .SubSectionType = SEERReportClass.SubSection.seeBeamMaterial
        End With

        ReDim Preserve lSubSection(UBound(lSubSection) + 1)

        ' Starting one below lRowsStartIndex lets every row block begin with the same increment.
        RowIndex = lRowsStartIndex - 1

        'Material Used
        RowIndex = RowIndex + 1
        lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
        lRows(RowIndex).RowText = strMaterial
        ' The material name is looked up with the form's MaterialIndex, so that index must lie
        ' within ArrayMaterials.
        lRows(RowIndex).RowValue = ArrayMaterials(MaterialIndex)
        ' Growing after each write keeps the slot for the next row in bounds; the last growth
        ' leaves the trailing spare.
        ReDim Preserve lRows(UBound(lRows) + 1)

        'Modulus of Elasticity
        RowIndex = RowIndex + 1
        lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
        lRows(RowIndex).RowText = strModulusOfElasticity
        lRows(RowIndex).RowValue = mBeams.ModulusOfElasticity
        lRows(RowIndex).RowUnit = strUnitMPa
        ReDim Preserve lRows(UBound(lRows) + 1)

        'Modulus of Rigidity
        RowIndex = RowIndex + 1
        lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
        lRows(RowIndex).RowText = strModulusOfRigidity
        lRows(RowIndex).RowValue = mBeams.ModulusOfRigidity
        lRows(RowIndex).RowUnit = strUnitMPa
        ReDim Preserve lRows(UBound(lRows) + 1)

        'Specific Mass
        RowIndex = RowIndex + 1
        lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
        lRows(RowIndex).RowText = strSpecificMass
        lRows(RowIndex).RowValue = mBeams.SpecificMass
        lRows(RowIndex).RowUnit = strUnitKgPerM3
        ReDim Preserve lRows(UBound(lRows) + 1)

        lRowsLastIndex = RowIndex

    End Sub

    ''' <summary>
    ''' Adds a material properties subsection read from Solid Edge: four properties with their
    ''' stored values, a density row from a document variable, then eight more properties formatted
    ''' through the document's units of measure, thirteen rows in all. With a start of 10 it fills
    ''' rows 10 to 22 and sets lRowsLastIndex to 22. It adds nothing and leaves lRowsLastIndex
    ''' unchanged when the active document is an assembly or the first property of set 7 has an
    ''' empty value.
    ''' </summary>
    Private Sub InitializeReportFor_MaterialSE(ByRef lSubSection() As SEERReportClass.SubSectionStructure, ByRef lRows() As SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Dim CurrentSubSectionIndex As Integer
        Dim RowIndex As Integer
        Dim CommonAppObject As SolidEdge.Framework.Interop.Application
        Dim ActiveDocument As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim PropertySet As SolidEdge.Framework.Interop.Properties
        Dim PropertyCollection As SolidEdge.Assembly.Interop.AssemblyDocument
        Dim PartDocument As SolidEdge.Part.Interop.PartDocument
        Dim UnitsOfMeasure As SolidEdge.Framework.Interop.UnitsOfMeasure
        ' Bounds on entry, used by the Catch block to cut both arrays back to their incoming size.
        Dim SubSectionUBoundAtStart As Integer = UBound(lSubSection)
        Dim RowsUBoundAtStart As Integer = UBound(lRows)

        Try
            ' Attaches to a running Solid Edge instance; if GetObject throws, the Catch block
            ' handles it with nothing added.
            CommonAppObject = GetObject(, "SolidEdge.Application")
            ' In edit mode the active document is used as an assembly and the first selected item
            ' as an occurrence; that occurrence's file is opened so its properties can be read,
            ' and the Finally block closes it again.
            If EditFlag Then
                PropertyCollection = CommonAppObject.ActiveDocument
                Dim filename As String = DirectCast(PropertyCollection.SelectSet.Item(1), SolidEdge.Assembly.Interop.Occurrence).OccurrenceFileName
                PartDocument = CommonAppObject.Documents.Open(filename)
            End If

            ActiveDocument = CommonAppObject.ActiveDocument
            ' ActiveDocument is read after the optional open. Exit Sub inside Try still runs the
            ' Finally block, so an opened part is also closed on this path.
            If CommonAppObject.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
                Exit Sub
            End If
            UnitsOfMeasure = ActiveDocument.UnitsOfMeasure
            PropertySet = ActiveDocument.Properties.Item(7)

            ' An empty first property is treated as no material data, and the method returns
            ' before touching either array.
            If PropertySet.Item(1).Value = "" Then
                Exit Sub
            End If

            CurrentSubSectionIndex = UBound(lSubSection)
            With lSubSection(CurrentSubSectionIndex)
                .SubSectionHeading = ""
                .SubSectionType = SEERReportClass.SubSection.seeBeamMaterialProperties
            End With

            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            RowIndex = lRowsStartIndex - 1

            ' The first four properties are reported as stored, with no unit formatting.
            RowIndex = RowIndex + 1
            lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
            lRows(RowIndex).RowText = PropertySet.Item(1).Name
            lRows(RowIndex).RowValue = PropertySet.Item(1).Value
            ReDim Preserve lRows(UBound(lRows) + 1)

            RowIndex = RowIndex + 1
            lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
            lRows(RowIndex).RowText = PropertySet.Item(2).Name
            lRows(RowIndex).RowValue = PropertySet.Item(2).Value
            ReDim Preserve lRows(UBound(lRows) + 1)

            RowIndex = RowIndex + 1
            lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
            lRows(RowIndex).RowText = PropertySet.Item(3).Name
            lRows(RowIndex).RowValue = PropertySet.Item(3).Value
            ReDim Preserve lRows(UBound(lRows) + 1)

            RowIndex = RowIndex + 1
            lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
            lRows(RowIndex).RowText = PropertySet.Item(4).Name
            lRows(RowIndex).RowValue = PropertySet.Item(4).Value
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Density
            RowIndex = RowIndex + 1
            lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
            lRows(RowIndex).RowText = DensityCaption
            ' Density is taken from a document variable rather than from property set 7, is
            ' converted to Double before formatting, and uses the form's DensityCaption as its
            ' text.
            lRows(RowIndex).RowValue = Convert.ToString(UnitsOfMeasure.FormatUnit(16, Convert.ToDouble(ActiveDocument.Variables("PhysicalProperties_Density").Value)))
            ReDim Preserve lRows(UBound(lRows) + 1)

            RowIndex = RowIndex + 1
            lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
            lRows(RowIndex).RowText = PropertySet.Item(5).Name
            ' Properties 5 to 12 each pass through FormatUnit with their own numeric code; these
            ' rows, like the others here, leave RowUnit unset.
            lRows(RowIndex).RowValue = UnitsOfMeasure.FormatUnit(15, PropertySet.Item(5).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            RowIndex = RowIndex + 1
            lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
            lRows(RowIndex).RowText = PropertySet.Item(6).Name
            lRows(RowIndex).RowValue = UnitsOfMeasure.FormatUnit(53, PropertySet.Item(6).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            RowIndex = RowIndex + 1
            lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
            lRows(RowIndex).RowText = PropertySet.Item(7).Name
            lRows(RowIndex).RowValue = UnitsOfMeasure.FormatUnit(30, PropertySet.Item(7).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            RowIndex = RowIndex + 1
            lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
            lRows(RowIndex).RowText = PropertySet.Item(8).Name
            lRows(RowIndex).RowValue = UnitsOfMeasure.FormatUnit(27, PropertySet.Item(8).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            RowIndex = RowIndex + 1
            lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
            lRows(RowIndex).RowText = PropertySet.Item(9).Name
            lRows(RowIndex).RowValue = UnitsOfMeasure.FormatUnit(58, PropertySet.Item(9).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            RowIndex = RowIndex + 1
            lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
            lRows(RowIndex).RowText = PropertySet.Item(10).Name
            lRows(RowIndex).RowValue = UnitsOfMeasure.FormatUnit(27, PropertySet.Item(10).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            RowIndex = RowIndex + 1
            lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
            lRows(RowIndex).RowText = PropertySet.Item(11).Name
            lRows(RowIndex).RowValue = UnitsOfMeasure.FormatUnit(27, PropertySet.Item(11).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            RowIndex = RowIndex + 1
            lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
            lRows(RowIndex).RowText = PropertySet.Item(12).Name
            lRows(RowIndex).RowValue = UnitsOfMeasure.FormatUnit(58, PropertySet.Item(12).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Set only after every row was written. An exception part way through removes the
            ' subsection and rows already added, and the growth of both arrays, while
            ' lRowsLastIndex keeps its incoming value.
            lRowsLastIndex = RowIndex

        Catch ex As Exception
            ' The arrays are restored only when the subsection array has grown. In either case the
            ' exception is not passed on to the caller.
            If UBound(lSubSection) > SubSectionUBoundAtStart Then
                ReDim Preserve lSubSection(SubSectionUBoundAtStart)
                lSubSection(SubSectionUBoundAtStart) = Nothing
                ' Rows beyond the starting bound disappear with the ReDim below, so only written
                ' rows inside the original bounds need clearing. Example: with start 10 and entry
                ' bound 10, a failure on the third row leaves RowIndex at 12; row 10 is cleared,
                ' and lRows is then cut back to bound 10.
                For k As Integer = lRowsStartIndex To Math.Min(RowIndex, RowsUBoundAtStart)
                    lRows(k) = Nothing
                Next k
                ReDim Preserve lRows(RowsUBoundAtStart)
            End If

        Finally
            ' A part is opened only in edit mode. The form takes focus, the part is closed without
            ' saving, and the assembly becomes active again.
            If EditFlag AndAlso PartDocument IsNot Nothing Then
                Me.Focus()
                PartDocument.Close(False)
                PropertyCollection.Activate()
            End If
            ' References are dropped on every exit path, including the early Exit Sub returns.
            PartDocument = Nothing
            PropertyCollection = Nothing
            ActiveDocument = Nothing
            CommonAppObject = Nothing
        End Try

    End Sub

    Private Sub InitializeReportFor_Guide(ByRef lSubSection() As SEERReportClass.SubSectionStructure, ByRef lRows() As SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)

    End Sub

    ''' <summary>
    ''' Recalculates the beam, then adds two subsections, XY plane results followed by XZ plane
    ''' results, each headed by the text of the matching group box. The XY block has a beam weight
    ''' row, then reaction, moment and rotation rows for each support and a deflection row for each
    ''' load; the XZ block has the same rows without beam weight. The row count is 1 + 2 × (3 ×
    ''' supports + loads): with 2 supports, 1 load and a start of 10, XY fills rows 10 to 17, XZ
    ''' fills rows 18 to 24, and lRowsLastIndex becomes 24.
    ''' </summary>
    Private Sub InitializeReportFor_Results(ByRef lSubSection() As SEERReportClass.SubSectionStructure, ByRef lRows() As SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Dim CurrentSubSectionIndex As Integer
        Dim RowIndex As Integer
        Dim CommonAppObjectForResults As SolidEdge.Framework.Interop.Application
        Dim ActiveDocToBeReported As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try
            'Start performing calculations
            Calculate(False)
            CommonAppObjectForResults = GetObject(, "SolidEdge.Application")
            ' This document's UnitsOfMeasure formats every row except the moment rows.
            ActiveDocToBeReported = CommonAppObjectForResults.ActiveDocument

            RowIndex = lRowsStartIndex - 1

            CurrentSubSectionIndex = UBound(lSubSection)

            With lSubSection(CurrentSubSectionIndex)
                .SubSectionHeading = groupXYPlaneResults.Text
                .SubSectionType = SEERReportClass.SubSection.seeBeamResultsXY
            End With

            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            'Beam Weight
            RowIndex = RowIndex + 1
            lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
            lRows(RowIndex).RowText = strBeamWeight
            ' Beam weight is reported only in the XY block.
            lRows(RowIndex).RowValue = ActiveDocToBeReported.UnitsOfMeasure.FormatUnit(3, mBeams.BeamWeight())
            ReDim Preserve lRows(UBound(lRows) + 1)

            For i As Integer = 1 To mBeams.SupportCount()
                ' Captions pass through the form's lbl control, so after these loops lbl keeps the
                ' last caption text assigned to it. Supports are numbered from 1; the second
                ' support, for example, gets the caption text followed by a space and 2.
                lbl.Text = strReactionAtSupport
                Dim ResultsCaption As String
                ResultsCaption = lbl.Text & " " & CStr(i)

                'Reaction at Supports
                RowIndex = RowIndex + 1
                lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
                lRows(RowIndex).RowText = ResultsCaption
                ' Supports are read from mBeams with a 1-based Short index.
                lRows(RowIndex).RowValue = ActiveDocToBeReported.UnitsOfMeasure.FormatUnit(26, mBeams.Item(CType(i, Short)).Reaction_XYPlane())
                ReDim Preserve lRows(UBound(lRows) + 1)
            Next i

            For i As Integer = 1 To mBeams.SupportCount
                lbl.Text = strMomentAtSuport
                Dim ResultsCaption As String
                ResultsCaption = lbl.Text & " " & CStr(i)
                'Moment at Supports
                RowIndex = RowIndex + 1
                lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
                lRows(RowIndex).RowText = ResultsCaption
                ' Moments are converted with the form's decimal helpers instead of FormatUnit, and
                ' are the only rows here that carry a unit in RowUnit.
                lRows(RowIndex).RowValue = GetStringForDecimalNumber(CStr(GetDecimalValue(CStr(mBeams.Item(CType(i, Short)).Moment_XYPlane()), CStr(mBeams.Item(CType(i, Short)).Moment_XYPlane()), "")))
                lRows(RowIndex).RowUnit = strUnitNewtonMetre
                ReDim Preserve lRows(UBound(lRows) + 1)
            Next i

            For i As Integer = 1 To mBeams.SupportCount
                lbl.Text = strRotationAtSupport
                Dim ResultsCaption As String
                ResultsCaption = lbl.Text & " " & CStr(i)
                'Rotation at Supports
                RowIndex = RowIndex + 1
                lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
                lRows(RowIndex).RowText = ResultsCaption
                lRows(RowIndex).RowValue = ActiveDocToBeReported.UnitsOfMeasure.FormatUnit(2, mBeams.Item(CType(i, Short)).Rotation_XYPlane())
                ReDim Preserve lRows(UBound(lRows) + 1)
            Next i

            For i As Integer = 1 To mBeams.LoadCount

                lbl.Text = strDeflectionArLoad
                Dim ResultsCaption As String
                ResultsCaption = lbl.Text & " " & CStr(i)
                'Deflection at Loads
                RowIndex = RowIndex + 1
                lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
                lRows(RowIndex).RowText = ResultsCaption
                ' Deflections are read per load from mBeams.Loads, so this loop runs LoadCount
                ' times rather than SupportCount times.
                lRows(RowIndex).RowValue = ActiveDocToBeReported.UnitsOfMeasure.FormatUnit(1, mBeams.Loads(CType(i, Short)).Deflection_XYPlane())
                ReDim Preserve lRows(UBound(lRows) + 1)
            Next i

            'For all the beam properties insert xz plane results
            CurrentSubSectionIndex = UBound(lSubSection)
            ' The current spare slot becomes the XZ subsection and a new spare is added, so every
            ' row from here on takes the XZ type.
            With lSubSection(CurrentSubSectionIndex)
                .SubSectionHeading = groupXZPlaneResults.Text
                .SubSectionType = SEERReportClass.SubSection.seeBeamResultsXZ
            End With

            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' The XZ loops mirror the XY loops but read the XZ plane values, starting right after
            ' the last XY row.
            For i As Integer = 1 To mBeams.SupportCount()
                lbl.Text = strReactionAtSupport
                Dim ResultsCaption As String
                ResultsCaption = lbl.Text & " " & CStr(i)

                'Reaction at Supports
                RowIndex = RowIndex + 1
                lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
                lRows(RowIndex).RowText = ResultsCaption
                lRows(RowIndex).RowValue = ActiveDocToBeReported.UnitsOfMeasure.FormatUnit(26, mBeams.Item(CType(i, Short)).Reaction_XZPlane())
                ReDim Preserve lRows(UBound(lRows) + 1)
            Next i

            For i As Integer = 1 To mBeams.SupportCount
                lbl.Text = strMomentAtSuport
                Dim ResultsCaption As String
                ResultsCaption = lbl.Text & " " & CStr(i)
                'Moment at Supports
                RowIndex = RowIndex + 1
                lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
                lRows(RowIndex).RowText = ResultsCaption
                lRows(RowIndex).RowValue = GetStringForDecimalNumber(CStr(GetDecimalValue(CStr(mBeams.Item(CType(i, Short)).Moment_XZPlane()), CStr(mBeams.Item(CType(i, Short)).Moment_XZPlane()), "")))
                lRows(RowIndex).RowUnit = strUnitNewtonMetre
                ReDim Preserve lRows(UBound(lRows) + 1)
            Next i

            For i As Integer = 1 To mBeams.SupportCount
                lbl.Text = strRotationAtSupport
                Dim ResultsCaption As String
                ResultsCaption = lbl.Text & " " & CStr(i)
                'Rotation at Supports
                RowIndex = RowIndex + 1
                lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
                lRows(RowIndex).RowText = ResultsCaption
                lRows(RowIndex).RowValue = ActiveDocToBeReported.UnitsOfMeasure.FormatUnit(2, mBeams.Item(CType(i, Short)).Rotation_XZPlane())
                ReDim Preserve lRows(UBound(lRows) + 1)
            Next i

            For i As Integer = 1 To mBeams.LoadCount

                lbl.Text = strDeflectionArLoad
                Dim ResultsCaption As String
                ResultsCaption = lbl.Text & " " & CStr(i)
                'Deflection at Loads
                RowIndex = RowIndex + 1
                lRows(RowIndex).SubSectionType = lSubSection(CurrentSubSectionIndex).SubSectionType
                lRows(RowIndex).RowText = ResultsCaption
                lRows(RowIndex).RowValue = ActiveDocToBeReported.UnitsOfMeasure.FormatUnit(1, mBeams.Loads(CType(i, Short)).Deflection_XZPlane())
                ReDim Preserve lRows(UBound(lRows) + 1)
            Next i

            ' An exception before this line is passed on to the caller, with lRowsLastIndex
            ' unchanged.
            lRowsLastIndex = RowIndex

        Catch ex As Exception
            ' Unlike the Solid Edge material builder, rows and subsections added before a failure
            ' stay in the arrays when the exception is rethrown.
            Throw
        Finally
            ' The Solid Edge references are released whether or not the build succeeded.
            ActiveDocToBeReported = Nothing
            CommonAppObjectForResults = Nothing
        End Try
    End Sub

    Private Sub InitializeReportFor_FailureReasons(ByRef lSubSection() As SEERReportClass.SubSectionStructure, ByRef lRows() As SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)

    End Sub

    Private Sub SELBeamParameters_OnItemClicked(ByVal sender As Object, ByVal e As _DSEListCtrlXEvents_OnItemClickedEvent) Handles SELBeamParameters.OnItemClicked

    End Sub

    Private Sub SELLoads_OnItemClicked(ByVal sender As System.Object, ByVal e As _DSEListCtrlXEvents_OnItemClickedEvent) Handles SELLoads.OnItemClicked

    End Sub
End Class
End Namespace
