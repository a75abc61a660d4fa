' Validates proposed diameter, width and height values for a beam section against the current
' section in mBeams, and builds and writes the beam report. Each Check function returns the new
' value when it fits the other dimension of the section, and otherwise falls back to the original
' value. Saving starts at btnSaveas_Click, which calls StartReportWriting. That method gathers
' header, section and row data through InitializeReportClass and InitializeReportFor_Header and
' passes them to SEERReportClass.CreateReport. It then clears FailReasonStringsForReport whether
' or not report creation succeeded.
#Region " Imported Namespaces "

Imports BeamBase.PinnedEffectiveLength
Imports PriteRa.cDataView
Imports SEERCommon
Imports SEERCommon.SEERReportClass
Imports SEERCommon.SEERReportClass.modOLEDocumentPropertiesReportClass
Imports System.Drawing.Printing
Imports System.Runtime.Serialization.Formatters.Binary
#End Region
Namespace Beam
Partial Friend Class frmBeams
	Inherits System.Windows.Forms.Form

#Region " Module Variables for class "

#End Region

	''' <summary>
	''' With a hole, the new outside diameter is accepted only if it is strictly larger than the
	''' current inside diameter: inside 20 and new outside 20 returns the original. Without a hole
	''' any value is accepted. If reading the section throws, the error is swallowed and the
	''' function returns 0.
	''' </summary>
	Private Function CheckOutsideDiameter(ByVal OriginalOutsideDiameter As Double, ByVal NewOutsideDiameter As Double) As Double

        Try

            Dim sInsideDiameter As Double = mBeams.Section1.InsideDiameter

            If mBeams.Section1.Hole = True Then

                If NewOutsideDiameter > sInsideDiameter Then

                    CheckOutsideDiameter = NewOutsideDiameter

                Else

                    CheckOutsideDiameter = OriginalOutsideDiameter

                End If

            Else

                CheckOutsideDiameter = NewOutsideDiameter

            End If

        Catch ex As Exception

        End Try

    End Function

	''' <summary>
	''' Unlike the outside check, the hole flag is not consulted. The new inside diameter must be
	''' strictly smaller than the current outside diameter, or the original is returned; a swallowed
	''' exception yields 0.
	''' </summary>
	Private Function CheckInsideDiameter(ByVal OriginalInsideDiameter As Double, ByVal NewInsideDiameter As Double) As Double

        Try

            Dim sOutsideDiameter As Double = mBeams.Section1.OutsideDiameter

            If NewInsideDiameter < sOutsideDiameter Then

                CheckInsideDiameter = NewInsideDiameter

            Else

                CheckInsideDiameter = OriginalInsideDiameter

            End If

        Catch ex As Exception

        End Try

    End Function

	''' <summary>
	''' Same rule as CheckOutsideDiameter, applied to width against slot width: with a hole and slot
	''' width 40, a new width of 50 is accepted and 40 keeps the original.
	''' </summary>
	Private Function CheckWidth_RS(ByVal OriginalWidth As Double, ByVal NewWidth As Double) As Double

        Try
            Dim sSlotWidth As Double = mBeams.Section1.SlotWidth

            If mBeams.Section1.Hole = True Then

                If NewWidth > sSlotWidth Then

                    CheckWidth_RS = NewWidth

                Else

                    CheckWidth_RS = OriginalWidth

                End If

            Else

                CheckWidth_RS = NewWidth

            End If

        Catch ex As Exception

        End Try

    End Function

	''' <summary>
	''' Cutout width must be strictly below the current section width, whatever the hole flag is.
	''' </summary>
	Private Function CheckCutoutWidth_RS(ByVal OriginalCutoutWidth As Double, ByVal NewCutoutWidth As Double) As Double

        Try
            Dim sWidth As Double = mBeams.Section1.Width

            If NewCutoutWidth < sWidth Then

                CheckCutoutWidth_RS = NewCutoutWidth

            Else

                CheckCutoutWidth_RS = OriginalCutoutWidth

            End If

        Catch ex As Exception

        End Try

    End Function

	''' <summary>
	''' Height is compared with slot height only when the section has a hole, using a strict
	''' greater-than.
	''' </summary>
	Private Function CheckHeight_RS(ByVal OriginalHeight As Double, ByVal NewHeight As Double) As Double

        Try

            Dim sSlotHeight As Double = mBeams.Section1.SlotHeight

            If mBeams.Section1.Hole = True Then

                If NewHeight > sSlotHeight Then

                    CheckHeight_RS = NewHeight

                Else

                    CheckHeight_RS = OriginalHeight

                End If

            Else

                CheckHeight_RS = NewHeight

            End If

        Catch ex As Exception

        End Try

    End Function

	''' <summary>
	''' Cutout height must be strictly below the current section height; otherwise the original
	''' value is kept.
	''' </summary>
	Private Function CheckCutoutHeight_RS(ByVal OriginalCutoutHeight As Double, ByVal NewCutoutHeight As Double) As Double

        Try
            Dim sHeight As Double = mBeams.Section1.Height

            If NewCutoutHeight < sHeight Then

                CheckCutoutHeight_RS = NewCutoutHeight

            Else

                CheckCutoutHeight_RS = OriginalCutoutHeight

            End If

        Catch ex As Exception

        End Try

    End Function

	Private Sub btnSaveas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveAs.Click

        StartReportWriting()

    End Sub

	Private Sub StartReportWriting()

		' The one-element arrays are placeholders; InitializeReportClass replaces them through
		' ByRef with correctly sized arrays.
		Dim lReport As SEERCommon.SEERReportClass = New SEERCommon.SEERReportClass("DTSEERV19")

		Dim lSubSection(0) As SubSectionStructure
		Dim lRows(0) As RowStructure
        Dim lReportHeader As New ReportHeaderStructure

        Try

            InitializeReportClass(lReportHeader, lSubSection, lRows)

            lReport.CreateReport(lReportHeader, lSubSection, lRows)
            ' Fail reasons are cleared after CreateReport returns, and also when it throws.
            ReDim FailReasonStringsForReport(0)
        Catch ex As Exception

            ' Clearing here as well keeps failure reasons from carrying into the next report when
            ' any step fails; the user sees only a general message.
            ReDim FailReasonStringsForReport(0)
            MsgBox(strErrorGeneral, MsgBoxStyle.Information, ComponentTitle)

        End Try

	End Sub

	Private Sub InitializeReportClass(ByRef lReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure, ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure)

		' Starting at -1 makes the first builder receive 0 as i + 1. The builders run in this
		' fixed order, each getting i + 1, evaluated before the call, together with i itself.
		Dim i As Integer = -1

		Dim lcSubSection(0) As SEERCommon.SEERReportClass.SubSectionStructure
		Dim lcRows(0) As SEERCommon.SEERReportClass.RowStructure
		Dim locReportHeader As SEERCommon.SEERReportClass.ReportHeaderStructure

        Try

            InitializeReportFor_Header(locReportHeader)

            InitializeReportFor_Inputs(lcSubSection, lcRows, i + 1, i)
            InitializeReportFor_MaterialDT(lcSubSection, lcRows, i + 1, i)
            InitializeReportFor_MaterialSE(lcSubSection, lcRows, i + 1, i)
            InitializeReportFor_Guide(lcSubSection, lcRows, i + 1, i)

            InitializeReportFor_Results(lcSubSection, lcRows, i + 1, i)

            InitializeReportFor_FailureReasons(lcSubSection, lcRows, i + 1, i)

            ' The output arrays are one element shorter than the working arrays, so the last
            ' working slot is left out. If lcRows ends at UBound 8, lRows gets indices 0 to 7 and
            ' Array.Copy copies 8 elements. A working UBound of 0 gives an empty array.
            ReDim lSubSection(UBound(lcSubSection) - 1)
            ReDim lRows(UBound(lcRows) - 1)

            System.Array.Copy(lcSubSection, lSubSection, UBound(lcSubSection))
            System.Array.Copy(lcRows, lRows, UBound(lcRows))

            ' The header is handed back only after every section has been built; the catch
            ' rethrows, so StartReportWriting shows its error message.
            lReportHeader = locReportHeader
        Catch ex As Exception
            Throw
        End Try

	End Sub

	Private Sub InitializeReportFor_Header(ByRef lReportHeader As ReportHeaderStructure)

		Dim TemporarilyOpenAssembly As SolidEdge.Framework.Interop.Application
		Dim lSummaryInfoTaken As SolidEdge.Framework.Interop.SummaryInfo

        Try

            ' Set Header Property Values. 

            lReportHeader.DateCreated = Now
            lReportHeader.GeneratedBy = Environment.UserName
            lReportHeader.ComponentName = ComponentName
            lReportHeader.Standard = StdChoosen

            If EditFlag = True Then

                ' Attaches to an already running Solid Edge instance. Its active document is
                ' treated as an assembly, and the first selected item (SelectSet is 1-based) as
                ' the occurrence whose part file supplies the summary properties.
                TemporarilyOpenAssembly = GetObject(, "SolidEdge.Application")

                Dim lAssDoc As SolidEdge.Assembly.Interop.AssemblyDocument = TemporarilyOpenAssembly.ActiveDocument

                Dim sFileName As String = CType(lAssDoc.SelectSet.Item(1), SolidEdge.Assembly.Interop.Occurrence).OccurrenceFileName

                Dim NewPartDoc As SolidEdge.Part.Interop.PartDocument = TemporarilyOpenAssembly.Documents.Open(sFileName)

                lSummaryInfoTaken = NewPartDoc.SummaryInfo

                lReportHeader.FileName = sFileName
                lReportHeader.Author = lSummaryInfoTaken.Author
                lReportHeader.Title = lSummaryInfoTaken.Title
                lReportHeader.DocumentNumber = lSummaryInfoTaken.DocumentNumber
                lReportHeader.RevisionNumber = lSummaryInfoTaken.RevisionNumber
                lReportHeader.ProjectName = lSummaryInfoTaken.ProjectName

                ' Focus returns to this form, the part opened only for reading is closed without
                ' saving, and the assembly is made active again.
                Me.Focus()

                NewPartDoc.Close(False)

                lAssDoc.Activate()


            Else

                ' When not editing there is no part file to read, so the document fields are
                ' blanked.
                lReportHeader.Author = ""
                lReportHeader.FileName = ""
                lReportHeader.Title = ""
                lReportHeader.DocumentNumber = ""
                lReportHeader.RevisionNumber = ""
                lReportHeader.ProjectName = ""

            End If

        Catch ex As Exception
            'Small Hack
            'Lets not come out of the reporting because of these exceptions.
        Finally

            ' Any exception above is swallowed, so fields set before the failure stay in the
            ' header and reporting goes on; these references are released in every case.
            lSummaryInfoTaken = Nothing
            TemporarilyOpenAssembly = Nothing

        End Try

	End Sub

End Class
End Namespace
