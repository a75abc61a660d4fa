' Evaluates rotation, deflection, torsional and axial stress at a position along the shaft, fills
' the XY and XZ result tables, caps how many features of one kind the shaft may hold, redraws the
' shaft preview and turns the shaft into a Solid Edge part. Each evaluator finds the section
' containing a position by summing section lengths times 1000 from the first section, then applies
' that section's properties from modGlobalVariables. Rotation and deflection are single trapezoid
' steps, each adding to a previous value passed in. The result tables read reactions and rotations
' from the mShaft supports and deflections from arrDeflection_XY and arrDeflection_XZ, and both
' write the shared hCol column handles. btnCreate_Click calls CreatePart, which builds and saves
' the part and returns its path; the click handler then places that path in the active assembly
' when a new shaft is being made.
Option Strict Off
Option Explicit On

Imports System.ComponentModel

Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports SolidEdge.Framework.Interop
Imports System.IO
Imports System.Math
Imports SolidEdge.Part.Interop
Imports SolidEdge.Assembly.Interop
Imports SEERCommon
Imports PriteRa
Imports SEERModel
Imports System.Text.RegularExpressions

Namespace Shaft
Partial Friend Class frmShaft
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' Adds one trapezoid step of M/EI to prevRotation, using the moment of inertia of the section
    ''' containing X_Rotation. For example, sections 0.1, 0.2 and 0.15 long have running ends 100,
    ''' 300 and 450, so X_Rotation = 250 picks section 2. With moments 2 and 4, ModOfElas 200000 and
    ''' inertia 1000, the step is 6*1000/(2*200000*1000) = 1.5E-05. If an exception is swallowed,
    ''' the function returns 0.
    ''' </summary>
    Private Function getRotationValue(ByVal X_Rotation As Double, ByVal prevMoment As Double, ByVal currMoment As Double, ByVal prevRotation As Double) As Double

        Dim i As Short
        Dim currElement As Short

        Try

            Dim currSectionLength As Double = 0

            'From the shaft object, initialize the number of elements
            Dim Count As Double = mShaft.Count
            'Get the current section length
            currSectionLength = mShaft.Item(1).Length * 1000

            ' A position at or before the end of section 1 uses section 1; past that point, the
            ' loop walks the running section ends until one reaches X.
            If X_Rotation <= currSectionLength Then        'First sect
                currElement = 1                 '1st section
            Else
                ' If X lies past the last section end, no section matches, so currElement keeps
                ' its initial 0 and MomentOfInertia(0) is used in the formula.
                For i = 2 To Count  'From second onwards the shaft
                    currSectionLength = currSectionLength + (mShaft.Item(i).Length * 1000)
                    If X_Rotation <= currSectionLength Then    'Section i
                        currElement = i                     'Element in section i
                        Exit For
                    End If
                Next
            End If
            'Calculate the rotation
            getRotationValue = ((prevMoment + currMoment) * 1000 / (2 * modGlobalVariables.ModOfElas * modGlobalVariables.MomentOfInertia(currElement))) + prevRotation
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Returns prevDeflection plus the mean of prevRotation and currRotation: a trapezoid step of
    ''' unit width that integrates rotation into deflection. A swallowed exception leaves the result
    ''' at 0.
    ''' </summary>
    Private Function getDeflectionValue(ByVal X_Deflection As Double, ByVal prevRotation As Double, ByVal currRotation As Double, ByVal prevDeflection As Double) As Double

        Dim i As Short

        Try

            Dim currSectionLength As Double = 0

            'From the shaft object, initialize a few values 
            Dim Count As Double = mShaft.Count
            'Get the section length
            currSectionLength = mShaft.Item(1).Length * 1000
            'Nxt get nxt element
            If X_Deflection <= currSectionLength Then        'First element
                'Do nothing
            Else
                For i = 2 To Count  'From second onwards array starts
                    currSectionLength = currSectionLength + (mShaft.Item(i).Length * 1000)
                    If X_Deflection <= currSectionLength Then    'Element i
                        Exit For
                    End If
                Next
            End If

            ' For example, rotations 0.002 and 0.004 with a previous deflection of 0.1 give 0.1 +
            ' 0.003 = 0.103.
            getDeflectionValue = ((prevRotation + currRotation) / 2) + prevDeflection
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Returns the torque of the loads up to X_Torsion, times 1000, divided by the torsional
    ''' section modulus of the section containing X. The function has no declared type, so it
    ''' returns Object, which is Nothing when X lies beyond the shaft length or an exception occurs.
    ''' </summary>
    Private Function getTorsionValue(ByVal X_Torsion As Double)

        Dim i As Short
        Dim j As Short

        Try

            'From the shaft object, initialize a few values 
            Dim Count As Double = mShaft.Count
            Dim LoadCount As Double = mShaft.LoadCount
            Dim ResultantTorque As Double = 0
            Dim toDivideBy As Double = 0
            Dim currSectionLength As Double

            i = 1
            ResultantTorque = 0
            'From the load distance obtain the torque at the particular point
            If X_Torsion <= LoadDistance_FromFirstElement(i) Then
                ResultantTorque = 0
            Else
                ' Once X is past the first load, that load's torque always counts, but X equal to
                ' its distance still gives 0. Later loads count when X is at or beyond their
                ' distance. For example, loads at 50 and 200 with torques 10 and -4 give 10 at X =
                ' 120 and 6 at X = 200.
                ResultantTorque = ResultantTorque + mShaft.Loads(i).Torque
                For j = i + 1 To LoadCount  'By adding up the torque at the loads left of the present load
                    If X_Torsion >= LoadDistance_FromFirstElement(j) Then
                        ResultantTorque = ResultantTorque + mShaft.Loads(j).Torque
                    End If
                Next
            End If

            ' This is the same cumulative-length search as in the other evaluators. toDivideBy
            ' holds the section index used for TorsionalSectionModulus and stays 0 when X is past
            ' the last section.
            currSectionLength = mShaft.Item(1).Length * 1000        'Get the section length
            If X_Torsion <= currSectionLength Then
                toDivideBy = 1
            Else
                For i = 2 To Count  'From second onwards the shaft
                    currSectionLength = currSectionLength + (mShaft.Item(i).Length * 1000)
                    If X_Torsion <= currSectionLength Then    'Section i
                        toDivideBy = i      'Divisor for the section
                        Exit For
                    End If
                Next
            End If

            Dim ShaftLength As Double
            ShaftLength = calculateShaftLength()
            ShaftLength = ShaftLength * 1000
            ' calculateShaftLength is scaled by 1000 to match the section positions; for positions
            ' past the end, the return value stays unset.
            If X_Torsion <= ShaftLength Then
                getTorsionValue = ((ResultantTorque * 1000) / modGlobalVariables.TorsionalSectionModulus(toDivideBy))     'Get the torsion for the section
            End If
        Catch ex As Exception

        End Try


    End Function
    ''' <summary>
    ''' Returns the axial forces of the loads up to X_Tension, minus the force carried by axially
    ''' rigid supports up to X, divided by the circular area of the section containing X. Like
    ''' getTorsionValue, it returns Object, which is Nothing after an exception.
    ''' </summary>
    Private Function getTensionValue(ByVal X_Tension As Double)

        Dim i As Short
        Dim j As Short
        Dim arrAxialForce() As Double
        Dim sumAxialRigid As Double
        Dim sumAxialLoadPrevLoad As Double
        Dim currElement As Short
        Dim diameterTempD As Double

        Try

            'From the shaft object, initialize a few values 
            Dim countElem As Double = mShaft.Count
            Dim countLoad As Double = mShaft.LoadCount
            Dim countSupports As Double = mShaft.SupportCount
            ' The array is used from index 1 to countSupports. Entries for supports that are not
            ' axially rigid stay 0, so only rigid supports feed sumAxialRigid.
            ReDim arrAxialForce(countSupports)
            Dim currSectionLength As Double
            Dim sectionArea As Double
            Dim totalAxialForce As Double

            totalAxialForce = calculateTotAxialForce()
            For i = 1 To countSupports
                If mShaft.Supports(i).AxiallyRigid = True Then
                    ' Each rigid support is given the whole total from calculateTotAxialForce. For
                    ' example, a total of 500 with one rigid support left of X contributes 500 to
                    ' sumAxialRigid.
                    arrAxialForce(i) = totalAxialForce
                End If
            Next i

            ' then find the sum of axial load at each section
            i = 1
            sumAxialRigid = 0
            If X_Tension <= SupportDistance_FromFirstElement(i) Then
                sumAxialRigid = 0
            Else
                ' This uses the same inclusion rule as the torque sum: the first support counts
                ' once X is past it, and later ones count when X is at or beyond them.
                sumAxialRigid = sumAxialRigid + arrAxialForce(i)
                For j = i + 1 To countSupports
                    If X_Tension >= SupportDistance_FromFirstElement(j) Then
                        sumAxialRigid = sumAxialRigid + arrAxialForce(j)
                    End If
                Next
            End If

            ' Find the Prev sum of axial load at each load group
            i = 1
            sumAxialLoadPrevLoad = 0
            If X_Tension <= LoadDistance_FromFirstElement(i) Then
                sumAxialLoadPrevLoad = 0
            Else
                ' The axial forces of loads up to X are summed here and enter the final quotient
                ' with a positive sign, against the negated rigid-support sum.
                sumAxialLoadPrevLoad = sumAxialLoadPrevLoad + mShaft.Loads(i).AxialForce
                For j = i + 1 To countLoad
                    If X_Tension >= LoadDistance_FromFirstElement(j) Then
                        sumAxialLoadPrevLoad = sumAxialLoadPrevLoad + mShaft.Loads(j).AxialForce
                    End If
                Next
            End If

            ' Now finally divide sum of axials by the corresponding sectional areas.
            currSectionLength = mShaft.Item(1).Length * 1000
            If X_Tension <= currSectionLength Then
                currElement = 1
            Else
                For i = 2 To countElem
                    currSectionLength = currSectionLength + mShaft.Item(i).Length * 1000
                    If X_Tension <= currSectionLength Then
                        currElement = i
                        Exit For
                    End If
                Next
            End If

            diameterTempD = mShaft.Item(currElement).Diameter * 1000
            ' Here i is the loop variable of the section search: it equals currElement when that
            ' loop exits early, and it is still 1 when X falls in the first section. A cone
            ' section uses the mean of its two end diameters; for example, 20 and 30 give 25.
            If (mShaft.Item(i).SectionType = ShaftsSections.SectionTypes.shaftcone) Then
                diameterTempD = (mShaft.Item(i).Diameter * 1000 + (mShaft.Item(i).SecondConeDiameter * 1000)) / 2
            End If

            ' This is the solid circular area pi*d^2/4. A diameter of 20 gives about 314.16, so a
            ' net axial force of 1000 gives about 3.18.
            sectionArea = PI * (diameterTempD ^ 2) / 4
            getTensionValue = (-sumAxialRigid + sumAxialLoadPrevLoad) / sectionArea
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the XY table first and then the XZ table; both write hCol, so afterwards hCol holds
    ''' the XZ column handles.
    ''' </summary>
    Public Sub displayResults()
        Try
            buildSELResultsXYPlane()
            buildSELResultsXZPlane()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fills SELResultsXYPlane with one row per support reaction, then one per support rotation,
    ''' then one per load deflection. Each row is a label plus the support or load number, with a
    ''' value formatted in the active Solid Edge document's units. Because of On Error Resume Next,
    ''' a failing statement, such as when no Solid Edge is running, is skipped and the rest still
    ''' runs.
    ''' </summary>
    Private Sub buildSELResultsXYPlane()

        On Error Resume Next
        Dim j As Short
        Dim i As Integer
        Dim rItem As Object
        Dim memberValue As Object
        Dim stringMemberValue As Object

        ' Attaches to the already running Solid Edge instance; its active document supplies
        ' UnitsOfMeasure for every value in the table.
        Dim objSolidEdge As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim objactiveDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        objactiveDoc = objSolidEdge.ActiveDocument

        ' The list stays hidden while its columns and rows are deleted and reinserted, and it is
        ' shown again at the end.
        SELResultsXYPlane.SingleRowSelection = True
        SELResultsXYPlane.Visible = False
        SELResultsXYPlane.BestFitAllColumns()
        SELResultsXYPlane.DeleteAllColumns()

        i = SELISTCTRLXLib.SEVFormat.SEVFormatLeft
        ' Column handles are kept in the shared hCol array; values go to the column in hCol(2),
        ' while each row label comes from InsertItem.
        hCol(1) = SELResultsXYPlane.InsertColumn(0, SELResultsXYPlane_Header1, SELISTCTRLXLib.SELVColumnFmt.SEVColumnFmtCustom, ResultsXYPlaneHeader1_Width, 0, 0, 0, i, memberValue)
        hCol(2) = SELResultsXYPlane.InsertColumn(1, SELResultsXYPlane_Header2, SELISTCTRLXLib.SELVColumnFmt.SEVColumnFmtCustom, ResultsXYPlaneHeader2_Width, 0, 0, 0, i, memberValue)

        SELResultsXYPlane.DeleteAllItems()

        'Display Reaction at supports
        For j = 1 To mShaft.SupportCount

            lbl.Text = strReactionAtSupport
            ' lbl only supplies the label text, so the rows read as the reaction label followed by
            ' " 1", " 2" and so on.
            SELResultsXYPlane_Row = lbl.Text & " " & j
            rItem = SELResultsXYPlane.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertLast, 1, SELResultsXYPlane_Row, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

            i = SELISTCTRLXLib.SEVFormat.SEVFormatRight Or SELISTCTRLXLib.SEVFormat.SEVFormatVCenter Or SELISTCTRLXLib.SEVFormat.SEVFormatName
            ' igForce formats the value in the document's force units with default precision,
            ' whereas the rotation rows pass the shaft's AnglePrecision.
            stringMemberValue = objactiveDoc.UnitsOfMeasure.FormatUnit(DimensionType.igForce, (mShaft.Supports(j).Reaction_XYPlane))
            SELResultsXYPlane.SetItem(rItem, hCol(2), i, 0, 0, stringMemberValue, 0, 0, "", 0, 0, 0, 0, j)

        Next

        'Display Rotation at supports
        For j = 1 To mShaft.SupportCount

            lbl.Text = strRotationAtSupport
            SELResultsXYPlane_Row = lbl.Text & " " & j
            rItem = SELResultsXYPlane.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertLast, 1, SELResultsXYPlane_Row, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

            i = SELISTCTRLXLib.SEVFormat.SEVFormatRight Or SELISTCTRLXLib.SEVFormat.SEVFormatVCenter Or SELISTCTRLXLib.SEVFormat.SEVFormatName
            stringMemberValue = objactiveDoc.UnitsOfMeasure.FormatUnit(DimensionType.igAngle, mShaft.Supports(j).Rotation_XYPlane, mShaft.UOM.AnglePrecision)
            SELResultsXYPlane.SetItem(rItem, hCol(2), i, 0, 0, stringMemberValue, 0, 0, "", 0, 0, 0, 0, j)

        Next

        ' Display Deflection at loads
        stringMemberValue = 0
        For j = 1 To mShaft.LoadCount

            lbl.Text = strDeflectionAtLoad
            SELResultsXYPlane_Row = lbl.Text & " " & j
            rItem = SELResultsXYPlane.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertLast, 1, SELResultsXYPlane_Row, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

            i = SELISTCTRLXLib.SEVFormat.SEVFormatRight Or SELISTCTRLXLib.SEVFormat.SEVFormatVCenter Or SELISTCTRLXLib.SEVFormat.SEVFormatName

            ' arrDeflection_XY is indexed by each load's distance from the first element, not by
            ' load number. The stored value is divided by 1000 before FormatUnit shows it as a
            ' length with the shaft's LengthPrecision.
            SELResultsXYPlane.SetItem(rItem, hCol(2), i, 0, 0, objactiveDoc.UnitsOfMeasure.FormatUnit(DimensionType.igLinear, arrDeflection_XY(LoadDistance_FromFirstElement(j)) / 1000, mShaft.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 0)
        Next

        SELResultsXYPlane.Visible = True
        SELResultsXYPlane.BestFitAllColumns()
        SELResultsXYPlane.SingleRowSelection = True
        SELResultsXYPlane.SetDirtyCellFontType(SELISTCTRLXLib.SEDDirtyFontType.SedDirtyFontItalic)

        objactiveDoc = Nothing
        objSolidEdge = Nothing


    End Sub

    ''' <summary>
    ''' Builds the XZ table the same way as buildSELResultsXYPlane, reading the XZ reactions, XZ
    ''' rotations and arrDeflection_XZ, and it overwrites the shared hCol handles.
    ''' </summary>
    Private Sub buildSELResultsXZPlane()

        On Error Resume Next


        Dim j As Short
        Dim i As Integer
        Dim rItem As Object
        Dim memberValue As Object
        Dim stringMemberValue As Object

        Dim objSolidEdge As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim objactiveDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        objactiveDoc = objSolidEdge.ActiveDocument

        SELResultsXZPlane.BestFitAllColumns()
        SELResultsXZPlane.SingleRowSelection = True
        SELResultsXZPlane.Visible = False
        SELResultsXZPlane.DeleteAllColumns()

        i = SELISTCTRLXLib.SEVFormat.SEVFormatLeft
        hCol(1) = SELResultsXZPlane.InsertColumn(0, SELResultsXZPlane_Header1, SELISTCTRLXLib.SELVColumnFmt.SEVColumnFmtCustom, ResultsXZPlaneHeader1_Width, 0, 0, 0, i, memberValue)
        hCol(2) = SELResultsXZPlane.InsertColumn(1, SELResultsXZPlane_Header2, SELISTCTRLXLib.SELVColumnFmt.SEVColumnFmtCustom, ResultsXZPlaneHeader2_Width, 0, 0, 0, i, memberValue)

        SELResultsXZPlane.DeleteAllItems()

        'Display Reaction at supports
        For j = 1 To mShaft.SupportCount

            lbl.Text = strReactionAtSupport
            SELResultsXZPlane_Row = lbl.Text & " " & j
            rItem = SELResultsXZPlane.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertLast, 1, SELResultsXZPlane_Row, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

            i = SELISTCTRLXLib.SEVFormat.SEVFormatRight Or SELISTCTRLXLib.SEVFormat.SEVFormatVCenter Or SELISTCTRLXLib.SEVFormat.SEVFormatName
            stringMemberValue = objactiveDoc.UnitsOfMeasure.FormatUnit(DimensionType.igForce, mShaft.Supports(j).Reaction_XZPlane)
            SELResultsXZPlane.SetItem(rItem, hCol(2), i, 0, 0, stringMemberValue, 0, 0, "", 0, 0, 0, 0, j)

        Next

        'Display Rotation at supports
        For j = 1 To mShaft.SupportCount

            lbl.Text = strRotationAtSupport
            SELResultsXZPlane_Row = lbl.Text & " " & j
            rItem = SELResultsXZPlane.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertLast, 1, SELResultsXZPlane_Row, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

            i = SELISTCTRLXLib.SEVFormat.SEVFormatRight Or SELISTCTRLXLib.SEVFormat.SEVFormatVCenter Or SELISTCTRLXLib.SEVFormat.SEVFormatName
            stringMemberValue = objactiveDoc.UnitsOfMeasure.FormatUnit(DimensionType.igAngle, mShaft.Supports(j).Rotation_XZPlane, mShaft.UOM.AnglePrecision)
            SELResultsXZPlane.SetItem(rItem, hCol(2), i, 0, 0, stringMemberValue, 0, 0, "", 0, 0, 0, 0, j)

        Next

        ' Display Deflection at loads
        For j = 1 To mShaft.LoadCount

            lbl.Text = strDeflectionAtLoad
            SELResultsXZPlane_Row = lbl.Text & " " & j
            rItem = SELResultsXZPlane.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertLast, 1, SELResultsXZPlane_Row, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

            i = SELISTCTRLXLib.SEVFormat.SEVFormatRight Or SELISTCTRLXLib.SEVFormat.SEVFormatVCenter Or SELISTCTRLXLib.SEVFormat.SEVFormatName

            ' Uses the same distance-indexed lookup and division by 1000 as the XY deflection
            ' rows.
            SELResultsXZPlane.SetItem(rItem, hCol(2), i, 0, 0, objactiveDoc.UnitsOfMeasure.FormatUnit(DimensionType.igLinear, arrDeflection_XZ(LoadDistance_FromFirstElement(j)) / 1000, mShaft.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 0)
        Next

        SELResultsXZPlane.Visible = True
        SELResultsXZPlane.BestFitAllColumns()
        SELResultsXZPlane.SingleRowSelection = True
        SELResultsXZPlane.SetDirtyCellFontType(SELISTCTRLXLib.SEDDirtyFontType.SedDirtyFontItalic)
        objactiveDoc = Nothing
        objSolidEdge = Nothing


    End Sub

    ''' <summary>
    ''' Returns False once the shaft already holds four or more sections of featureType, so a caller
    ''' can refuse a fifth; line loads and other loads always return True. For example, three
    ''' sections of the type give True and four give False. A swallowed exception returns the
    ''' default False.
    ''' </summary>
    Private Function CountFeatures(ByVal featureType As Short) As Boolean
        Try
            Dim Count As Short
            Dim i As Short


            'Give a valid number
            If featureType = ShaftsSections.SectionTypes.lineload Or featureType = ShaftsSections.SectionTypes.otherLoad Then
                CountFeatures = True
            Else
                Count = 0
                For i = 1 To mShaft.Count
                    If mShaft.Item(i).SectionType = featureType Then
                        Count = Count + 1
                    End If
                Next
                If Count >= 4 Then
                    CountFeatures = False
                Else
                    CountFeatures = True
                End If
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Applies the same four-section cap as CountFeatures, but counts only sections whose
    ''' FeatureSide matches, so each side has its own four. No section type is exempt here.
    ''' </summary>
    Private Function CountLocknutFeatures(ByVal featureType As Short, ByVal FeatureSide As Boolean) As Boolean
        Try
            Dim Count As Short
            Dim i As Short

            Count = 0
            For i = 1 To mShaft.Count
                If mShaft.Item(i).SectionType = featureType Then
                    If mShaft.Item(i).FeatureSide = FeatureSide Then
                        Count = Count + 1
                    End If
                End If
            Next
            If Count >= 4 Then
                CountLocknutFeatures = False
            Else
                CountLocknutFeatures = True
            End If

        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Counts locknut grooves per side, with Count2 for FeatureSide False and Count3 for True. It
    ''' returns -1 when both sides hold four or more, 1 when only the False side does, and 0 in
    ''' every other case.
    ''' </summary>
    Private Function CountLeftRightLocknut(ByVal newFeatureSide As Boolean) As Short
        Dim Count2 As Short
        Dim Count3 As Short
        Dim i As Short

        Count2 = 0
        Count3 = 0
        For i = 1 To mShaft.Count
            If mShaft.Item(i).SectionType = ShaftsSections.SectionTypes.shaftLocknutGroove Then
                If mShaft.Item(i).FeatureSide = False Then
                    Count2 = Count2 + 1
                Else
                    Count3 = Count3 + 1
                End If
            End If
        Next
        ' For example, four grooves with FeatureSide False and two with True give 1, and four on
        ' each side give -1.
        If Count2 >= 4 And Count3 >= 4 Then
            CountLeftRightLocknut = -1
        ElseIf Count2 >= 4 Then
            CountLeftRightLocknut = 1
        ElseIf Count3 >= 4 Then
            CountLeftRightLocknut = 0
        Else
            CountLeftRightLocknut = 0
        End If
    End Function
    ''' <summary>
    ''' Redraws the shaft preview: InitialiseGraphics and ShowAxis_Shaft draw through
    ''' objGraphics_ShaftDrawing, and objBitmap_ShaftDrawing is then painted onto picShaft.
    ''' Non-numeric cboSection text makes CShort(CInt(...)) throw before any drawing, and the empty
    ''' Catch swallows it.
    ''' </summary>
    Private Sub StartGraphics()
        Dim PenArrow As New Pen(Color.Blue)
        Dim PenSupport As New Pen(Color.Magenta)
        Dim PenElement As New Pen(Color.Black)

        Try

            Dim shaftLength As Double = calculateShaftLength()

            ' Initialize the graphics variables for the shaft
            InitialiseGraphics(objGraphics_ShaftDrawing, False, picShaft.Width, picShaft.Height, activeLoad, activeSupport, CShort(CInt(cboSection.Text)))
            ShowAxis_Shaft(objGraphics_ShaftDrawing)
            Using gShaft As Graphics = picShaft.CreateGraphics()
                gShaft.DrawImage(objBitmap_ShaftDrawing, 0, 0)
            End Using
            picShaft.Refresh()

        Catch exStack As Exception

        Finally

            ' destroy the pens
            PenArrow.Dispose()
            ' The pens are disposed in Finally, so they are released even when drawing throws.
            PenSupport.Dispose()
            PenElement.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Hides the form, builds the shaft part through CreatePart and then closes the form. When the
    ''' active document is an ordinary or synchronous assembly and EditFlag is False, the saved part
    ''' is also placed in that assembly. With On Error Resume Next, the form still closes if a step
    ''' fails.
    ''' </summary>
    Private Sub btnCreate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCreate.Click
        On Error Resume Next

        Dim objAsyAppl As AssemblyDocument
        Dim objSynAsyAppl As AssemblyDocument

        Me.Hide()
        Dim objSolidEdge As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")

        Dim objActiveDoc
        If objSolidEdge.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
            objActiveDoc = objAsyAppl
        ElseIf objSolidEdge.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
            objActiveDoc = objSynAsyAppl
        End If

        If objSolidEdge.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Or objSolidEdge.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then

            objActiveDoc = objSolidEdge.ActiveDocument

            Dim partName As String = CreatePart()
            ' An empty name means no saved part, so nothing is inserted and control jumps straight
            ' to closing the form.
            If partName = "" Then
                GoTo NextPart
            End If
            ' DoEvents lets pending messages from the part's save and close run before the
            ' occurrence is added.
            System.Windows.Forms.Application.DoEvents()

            If EditFlag = False Then
                ' The occurrence is placed at the assembly origin with no rotation, as all six
                ' offsets and angles are 0.
                objActiveDoc.Occurrences.AddWithTransform(partName, 0, 0, 0, 0, 0, 0)
            End If

        Else
            ' For any other document type, the part is still created and saved, but its path is
            ' not used and nothing is inserted.
            CreatePart()
        End If

NextPart:
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Me.Close()
        objActiveDoc = Nothing
        objSolidEdge = Nothing

    End Sub

    ''' <summary>
    ''' Builds the shaft in a Solid Edge part document and returns its full path, or an empty result
    ''' when it is not saved. With EditFlag False, a new part starts from the starter file in the
    ''' install folder read from the registry. With EditFlag True, the part file of the first
    ''' selected occurrence in the active document is reopened and rebuilt. After a modelling
    ''' failure, the return value stays Nothing, which compares equal to "" in the caller.
    ''' </summary>
    Public Function CreatePart() As String
        On Error Resume Next

        Dim objasyAppl As AssemblyDocument
        Dim objSynasyAppl As AssemblyDocument

        Dim objSolidEdge As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim objPrtDoc As SolidEdge.Part.Interop.PartDocument
        Dim objActiveDoc

        ' get active document
        If objSolidEdge.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
            objActiveDoc = objasyAppl
        ElseIf objSolidEdge.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
            objActiveDoc = objSynasyAppl
        End If

        Dim oSelectSet As SolidEdge.Framework.Interop.SelectSet
        Dim strFileName As String
        Dim FileeErr As Short
        Dim strFullName As String
        Dim documentSaved As Boolean

        Dim starterfilename As String
        Dim ShaftPartName As String = "SEER_Shaft.par"
        Dim starterDirectory As String
        Dim oRegistry As New SEERRegistryClass("DTSEERV19")
        ' The starter file path is the registry install location combined with the shaft part file
        ' name.
        starterDirectory = oRegistry.ReadRegistryKey(SEERRegistryClass.RegistryKeyString.SEERInstallLocation)
        oRegistry = Nothing
        starterfilename = System.IO.Path.Combine(starterDirectory, ShaftPartName)

        ' Open a new part file or the active part document
        If EditFlag = False Then
            objPrtDoc = objSolidEdge.Documents.Add("solidedge.partdocument", starterfilename)
        Else
            objActiveDoc = objSolidEdge.ActiveDocument

            ' Get the selectset of the active document
            oSelectSet = objSolidEdge.ActiveDocument.SelectSet
            ' Only the first selected item is used; its OccurrenceFileName is the part file to
            ' open, and the document that is then active is taken as objPrtDoc.
            strFileName = oSelectSet.Item(1).OccurrenceFileName
            objPrtDoc = objSolidEdge.Documents.Open(strFileName)
            objPrtDoc = objSolidEdge.ActiveDocument
        End If

        ' Create a shaft with the information in sheets.
        ' Stays nonzero when there is no document or the call below raises.
        FileeErr = 1
        ' ModelABlock builds the shaft in the part at this path, and any nonzero result counts as
        ' failure.
        FileeErr = ModelABlock(objPrtDoc.FullName)


        If FileeErr Then
            ' On failure, the part is closed without being saved.
            MsgBox(errStrModelFailed, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Me.Text)
            objPrtDoc.Close()
        Else
            ' first update the properties of the part file.
            Let_SEProperties()

            ' save the Model command also
            Dim oRead As New SEERIOProperties
            oRead.Save_LastCommand(concat_Data(), 0)


            ' now save the part and the assembly file
            ' Save Part File
            objSolidEdge.DisplayAlerts = True
            ' DisplayAlerts is switched on so Solid Edge may show its prompts during the save; the
            ' path check below then decides whether the save took place.
            objPrtDoc.Save()
            System.Windows.Forms.Application.DoEvents()


            ' A document that still has no path after Save was never written to disk, so an empty
            ' string is returned instead of a file name.
            If objPrtDoc.Path = "" Then
                documentSaved = False
            Else
                System.Windows.Forms.Application.DoEvents()
                ' The full name is read before Close, because the document object is released
                ' right after.
                strFullName = objPrtDoc.FullName

                objPrtDoc.Close()
                System.Windows.Forms.Application.DoEvents()
                objPrtDoc = Nothing
                documentSaved = True
            End If

            If documentSaved = False Then
                CreatePart = ""

                objPrtDoc.Close()
                System.Windows.Forms.Application.DoEvents()
                objActiveDoc = Nothing
                objasyAppl = Nothing
                objSynasyAppl = Nothing
                oSelectSet = Nothing
                objPrtDoc = Nothing
                objSolidEdge = Nothing
                Exit Function
            End If

            If documentSaved = True Then
                ' On success, this returns the saved path for btnCreate_Click to insert; in edit
                ' mode, the assembly is updated so its occurrence reflects the rebuilt part.
                CreatePart = strFullName

                objPrtDoc.Close()
                If EditFlag Then
                    objActiveDoc.UpdateDocument()
                End If
                objActiveDoc = Nothing
                objasyAppl = Nothing
                objSynasyAppl = Nothing
                oSelectSet = Nothing
                objPrtDoc = Nothing
                objSolidEdge = Nothing
                Exit Function
            End If
        End If

    End Function
End Class
End Namespace
