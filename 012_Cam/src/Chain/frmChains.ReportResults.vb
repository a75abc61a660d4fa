' Builds the calculated-results part of a chain-drive report by appending sub-section entries and
' labelled value rows to two arrays that the caller owns. The single routine reads results held by
' Chains and the per-row decision fields of the form. It formats each measured value through the
' units-of-measure service of the active Solid Edge document, and plain numbers through
' regionalObj. Headings and row labels come from form controls and string fields. Eight
' sub-sections are appended in a fixed order, and every row is stamped with the type of the
' sub-section it belongs to, which keeps the two arrays linked. The caller passes the row index to
' start at and gets back the last index written; both arrays grow one slot at a time as entries
' are added.
Option Strict Off
Option Explicit On

Imports SEERCommon
Imports SEERCommon.SEERReportClass

Namespace Chain
Partial Friend Class frmChains
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Fills lSubSection and lRows in place. On entry, the last element of lSubSection must be the
	''' empty slot that receives the first heading, and lRows must already have an element at
	''' lRowsStartIndex. Each row write is followed by growing lRows by one, so an array whose upper
	''' bound equals lRowsStartIndex on entry always has room for the next row and ends with one
	''' unused trailing slot. lRowsLastIndex is assigned only when the whole routine completes;
	''' after an exception it keeps whatever value the caller passed.
	''' </summary>
	Private Sub InitializeReportFor_Results(ByRef lSubSection() As SEERReportClass.SubSectionStructure, ByRef lRows() As SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)

		' Index of the last row written. It is advanced just before each write, so after any row
		' statement it names the row just filled.
		Dim c As Integer
		' Despite its name, this holds the index in lSubSection of the sub-section currently being
		' filled. Every row copies the SubSectionType found at that index.
		Dim ChainCount As Integer

		' Holds the active document of the running Solid Edge instance. It is used only for
		' UnitsOfMeasure.FormatUnit and is released in the Finally block.
		Dim m_objApplication As SolidEdge.Framework.Interop.SolidEdgeDocument

		' Any exception raised in here, including a failure to attach to Solid Edge, is caught and
		' dropped. Rows already written stay in lRows, but lRowsLastIndex is not updated.
		Try

			' GetObject with an empty path binds to an already running Solid Edge application
			' instead of starting one. If none is running, the call throws and no rows are
			' written.
			m_objApplication = CType(CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

			' Starting one below lRowsStartIndex lets every row use the same increment-then-write
			' pattern. With lRowsStartIndex = 10, c starts at 9 and the first header lands at
			' index 10.
			c = lRowsStartIndex - 1

			' The sub-section slot to fill is always the current last element; after it is filled,
			' the array is extended so the next heading again goes into the last element. For
			' example, with UBound 3 on entry the first heading goes to slot 3 and the array grows
			' to UBound 4. After all eight headings, UBound is 11 and slot 11 is empty.
			ChainCount = UBound(lSubSection)
			' Headings take the current Text of form controls, so the report shows whatever
			' captions the form displays at the time of the call.
			lSubSection(ChainCount).SubSectionHeading = groupCalculatedResults1.Text
			lSubSection(ChainCount).SubSectionType = SubSection.CalculatedResultsSmall1Chain
			ReDim Preserve lSubSection(UBound(lSubSection) + 1)

			c = c + 1
			' Copying the current sub-section's type into each row is the only link between a row
			' and its heading; rows carry no index into lSubSection.
			lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType
			' Header rows set only RowText, prefixed with a line break, and leave RowValue unset.
			lRows(c).RowText = vbNewLine & SEListControl4_header2

			' Growing after each write, not before, keeps the slot at c + 1 available for the next
			' row, provided the array reached at least lRowsStartIndex on entry.
			ReDim Preserve lRows(UBound(lRows) + 1)

			' In a single-line If, every colon-separated statement after Then is conditional. The
			' increment, the three assignments and the ReDim are therefore all skipped together
			' when the flag converts to zero, leaving c unchanged.
			If CInt(TorqueInputRow) <> 0 Then c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl4_row1 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(59, Chains(0).TorqueResult)) : ReDim Preserve lRows(UBound(lRows) + 1)
			' Speed follows the same rule as torque, gated by SpeedInputRow and formatted through
			' its own FormatUnit code.
			If CInt(SpeedInputRow) <> 0 Then c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl4_row2 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(12, Chains(0).SpeedResult)) : ReDim Preserve lRows(UBound(lRows) + 1)
			' This three-way choice is used throughout. rowDecision.Add writes the formatted
			' value, AddButNoResult writes the row with the placeholder " - ", and any other value
			' writes no row and leaves c unchanged. Plain numbers such as the tooth count go
			' through regionalObj.FormatNumber with an empty format string, and then the localised
			' negative sign is converted to a minus.
			Select Case SprocketTeethResultCol_1 : Case rowDecision.Add : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl4_row3 : lRows(c).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(Chains(0).SprocketTeethResult, "")) : ReDim Preserve lRows(UBound(lRows) + 1) : Case rowDecision.AddButNoResult : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl4_row3 : lRows(c).RowValue = " - " : ReDim Preserve lRows(UBound(lRows) + 1) : End Select

			' Unlike the tooth count above, the pitch circle diameter goes through FormatUnit, so
			' its text follows the document's unit settings.
			Select Case SprocketPCDResultCol_1 : Case rowDecision.Add : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl4_row4 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(0).SprocketPCDResult)) : ReDim Preserve lRows(UBound(lRows) + 1) : Case rowDecision.AddButNoResult : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl4_row4 : lRows(c).RowValue = " - " : ReDim Preserve lRows(UBound(lRows) + 1) : End Select

			' The angle-of-contact row has no decision flag and is written in every sprocket block
			' that is emitted.
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl4_row5 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(2, Chains(0).AngleOfCotactResult)) : ReDim Preserve lRows(UBound(lRows) + 1)

			' The second sprocket block repeats the first exactly but reads Chains(1) and the
			' *_Col_2 fields. A change to one sprocket block needs the same change in the others.
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = vbNewLine & SEListControl4_header3 : ReDim Preserve lRows(UBound(lRows) + 1)
			If CInt(TorqueInputRow) <> 0 Then c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl4_row1 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(59, Chains(1).TorqueResult)) : ReDim Preserve lRows(UBound(lRows) + 1)
			If CInt(SpeedInputRow) <> 0 Then c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl4_row2 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(12, Chains(1).SpeedResult)) : ReDim Preserve lRows(UBound(lRows) + 1)
			Select Case SprocketTeethResultCol_2 : Case rowDecision.Add : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl4_row3 : lRows(c).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(Chains(1).SprocketTeethResult, "")) : ReDim Preserve lRows(UBound(lRows) + 1) : Case rowDecision.AddButNoResult : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl4_row3 : lRows(c).RowValue = " - " : ReDim Preserve lRows(UBound(lRows) + 1) : End Select

			Select Case SprocketPCDResultCol_2 : Case rowDecision.Add : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl4_row4 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(1).SprocketPCDResult)) : ReDim Preserve lRows(UBound(lRows) + 1) : Case rowDecision.AddButNoResult : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl4_row4 : lRows(c).RowValue = " - " : ReDim Preserve lRows(UBound(lRows) + 1) : End Select

			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl4_row5 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(2, Chains(1).AngleOfCotactResult)) : ReDim Preserve lRows(UBound(lRows) + 1)

			' The third sprocket block is emitted only when three or more sprockets were entered;
			' with two sprockets, Chains(2) is never read in this section.
			If Chains.NumOfSprocketsInput >= 3 Then

				' The third block's header uses header4, following header2 and header3 of the
				' first two blocks.
				c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = vbNewLine & SEListControl4_header4 : ReDim Preserve lRows(UBound(lRows) + 1)
				If CInt(TorqueInputRow) <> 0 Then c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl4_row1 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(59, Chains(2).TorqueResult)) : ReDim Preserve lRows(UBound(lRows) + 1)
				If CInt(SpeedInputRow) <> 0 Then c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl4_row2 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(12, Chains(2).SpeedResult)) : ReDim Preserve lRows(UBound(lRows) + 1)
				Select Case SprocketTeethResultCol_3 : Case rowDecision.Add : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl4_row3 : lRows(c).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(Chains(2).SprocketTeethResult, "")) : ReDim Preserve lRows(UBound(lRows) + 1) : Case rowDecision.AddButNoResult : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl4_row3 : lRows(c).RowValue = " - " : ReDim Preserve lRows(UBound(lRows) + 1) : End Select

				Select Case SprocketPCDResultCol_3 : Case rowDecision.Add : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl4_row4 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(2).SprocketPCDResult)) : ReDim Preserve lRows(UBound(lRows) + 1) : Case rowDecision.AddButNoResult : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl4_row4 : lRows(c).RowValue = " - " : ReDim Preserve lRows(UBound(lRows) + 1) : End Select

				c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl4_row5 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(2, Chains(2).AngleOfCotactResult)) : ReDim Preserve lRows(UBound(lRows) + 1)

			End If

			' The second sub-section holds pairwise results. Each label joins a row name and a
			' column header with " - ", and the header matches the pair: header2 for 1_2, header3
			' for 1_3 and header4 for 2_3.
			ChainCount = UBound(lSubSection)
			lSubSection(ChainCount).SubSectionHeading = groupCalculatedResults2.Text
			lSubSection(ChainCount).SubSectionType = SubSection.CalculatedResultsSmall2Chain
			ReDim Preserve lSubSection(UBound(lSubSection) + 1)

			' The 1–2 transmission ratio row depends only on its own flag, not on the sprocket
			' count.
			Select Case TransmissionRatioResultCol_1 : Case rowDecision.Add : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl5_row1 & " - " & SEListControl5_header2 : lRows(c).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(Chains.TransmissionRatioResult_1_2, "")) : ReDim Preserve lRows(UBound(lRows) + 1) : Case rowDecision.AddButNoResult : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl5_row1 & " - " & SEListControl5_header2 : lRows(c).RowValue = " - " : ReDim Preserve lRows(UBound(lRows) + 1) : End Select

			' The 1–3 ratio is considered only with three or more sprockets, and then its flag
			' chooses between a value, the placeholder or no row. No ratio row is written for the
			' pair 2–3.
			If Chains.NumOfSprocketsInput >= 3 Then : Select Case TransmissionRatioResultCol_2 : Case rowDecision.Add : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl5_row1 & " - " & SEListControl5_header3 : lRows(c).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(Chains.TransmissionRatioResult_1_3, "")) : ReDim Preserve lRows(UBound(lRows) + 1) : Case rowDecision.AddButNoResult : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl5_row1 & " - " & SEListControl5_header3 : lRows(c).RowValue = " - " : ReDim Preserve lRows(UBound(lRows) + 1) : End Select : End If

			' When all three corrected-center-distance flags are DoNotAdd, the empty Then branch
			' skips the whole block. Otherwise pair 1–2 is checked first, and pairs 1–3 and 2–3
			' only with three or more sprockets. These values pass Chains.UOM.LengthPrecision as a
			' third FormatUnit argument.
			If CorrectedCenterDistanceResultCol_1 = rowDecision.DoNotAdd And CorrectedCenterDistanceResultCol_2 = rowDecision.DoNotAdd And CorrectedCenterDistanceResultCol_3 = rowDecision.DoNotAdd Then
			Else : Select Case CorrectedCenterDistanceResultCol_1 : Case rowDecision.Add : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl5_row2 & " - " & SEListControl5_header2 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains.CorrectedCenterDistanceResult_1_2, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1) : Case rowDecision.AddButNoResult : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl5_row2 & " - " & SEListControl5_header2 : lRows(c).RowValue = " - " : ReDim Preserve lRows(UBound(lRows) + 1) : End Select
				' Pairs 1–3 and 2–3 both sit inside this sprocket-count check, and each one's own
				' flag still decides whether its row appears.
				If Chains.NumOfSprocketsInput >= 3 Then : Select Case CorrectedCenterDistanceResultCol_2 : Case rowDecision.Add : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl5_row2 & " - " & SEListControl5_header3 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains.CorrectedCenterDistanceResult_1_3, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1) : Case rowDecision.AddButNoResult : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl5_row2 & " - " & SEListControl5_header3 : lRows(c).RowValue = " - " : ReDim Preserve lRows(UBound(lRows) + 1) : End Select
					Select Case CorrectedCenterDistanceResultCol_3 : Case rowDecision.Add : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl5_row2 & " - " & SEListControl5_header4 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains.CorrectedCenterDistanceResult_2_3, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1) : Case rowDecision.AddButNoResult : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl5_row2 & " - " & SEListControl5_header4 : lRows(c).RowValue = " - " : ReDim Preserve lRows(UBound(lRows) + 1) : End Select
				End If : End If

			' Center distance uses the same all-DoNotAdd skip and the same pair order as the
			' corrected center distance above, but reads the CenterDistanceResult_* values.
			If CenterDistanceResultCol_1 = rowDecision.DoNotAdd And CenterDistanceResultCol_2 = rowDecision.DoNotAdd And CenterDistanceResultCol_3 = rowDecision.DoNotAdd Then
			Else : Select Case CenterDistanceResultCol_1 : Case rowDecision.Add : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl5_row3 & " - " & SEListControl5_header2 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains.CenterDistanceResult_1_2, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1) : Case rowDecision.AddButNoResult : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl5_row3 & " - " & SEListControl5_header2 : lRows(c).RowValue = " - " : ReDim Preserve lRows(UBound(lRows) + 1) : End Select
				If Chains.NumOfSprocketsInput >= 3 Then : Select Case CenterDistanceResultCol_2 : Case rowDecision.Add : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl5_row3 & " - " & SEListControl5_header3 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains.CenterDistanceResult_1_3, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1) : Case rowDecision.AddButNoResult : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl5_row3 & " - " & SEListControl5_header3 : lRows(c).RowValue = " - " : ReDim Preserve lRows(UBound(lRows) + 1) : End Select
					Select Case CenterDistanceResultCol_3 : Case rowDecision.Add : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl5_row3 & " - " & SEListControl5_header4 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains.CenterDistanceResult_2_3, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1) : Case rowDecision.AddButNoResult : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl5_row3 & " - " & SEListControl5_header4 : lRows(c).RowValue = " - " : ReDim Preserve lRows(UBound(lRows) + 1) : End Select
				End If : End If

			' The third sub-section holds results read from Chains itself, not from a single
			' sprocket entry.
			ChainCount = UBound(lSubSection)
			lSubSection(ChainCount).SubSectionHeading = groupCalculatedResults3.Text
			lSubSection(ChainCount).SubSectionType = SubSection.CalculatedResultsSmall3Chain
			ReDim Preserve lSubSection(UBound(lSubSection) + 1)

			' This condition is the inverse of the torque and speed checks: the link-count row is
			' written only when NumOfChainLinksResultRow converts to zero.
			If CInt(NumOfChainLinksResultRow) = 0 Then : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl6_row1 : lRows(c).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(Chains.NumOfChainLinksResult, "")) : ReDim Preserve lRows(UBound(lRows) + 1) : End If

			' Pitch length passes the length precision, while the power, force and velocity rows
			' below call FormatUnit without a precision argument.
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl6_row7 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains.PitchLengthResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl6_row2 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(48, Chains.DiagramPowerResult)) : ReDim Preserve lRows(UBound(lRows) + 1)
			' Calculated power is listed only when PowerInputRow is DoNotAdd. The diagram power on
			' the line above is written in every case.
			If PowerInputRow = rowDecision.DoNotAdd Then c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl6_row8 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(48, Chains.PowerResult)) : ReDim Preserve lRows(UBound(lRows) + 1)
			' Tractive, centrifugal and total tractive force pass the same FormatUnit code, so all
			' three are shown in the same unit.
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl6_row3 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(26, Chains.TractiveForceResult)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl6_row4 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(26, Chains.CentrifugalForceResult)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl6_row5 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(26, Chains.TotalTractiveForceResult)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl6_row6 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(37, Chains.CircumVelocityResult)) : ReDim Preserve lRows(UBound(lRows) + 1)

			' The fourth sub-section takes its heading from a label control rather than a group
			' box.
			ChainCount = UBound(lSubSection)
			lSubSection(ChainCount).SubSectionHeading = lblStrengthValidation.Text
			lSubSection(ChainCount).SubSectionType = SubSection.CalculatedResultsSmall4Chain
			ReDim Preserve lSubSection(UBound(lSubSection) + 1)

			' Both safety coefficients are formatted through regionalObj rather than FormatUnit,
			' with the same negative-sign conversion as the tooth count.
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl7_row1 : lRows(c).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(Chains.StaticSafetyCoefficientResult, "")) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl7_row2 : lRows(c).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(Chains.DynamicSafetyCoefficientResult, "")) : ReDim Preserve lRows(UBound(lRows) + 1)
			' When StdChoosen is 2 or 4, both the calculated and the allowable joint-pressure rows
			' are written, because every statement after Then on this single line is conditional.
			' For any other value neither row appears, and c ends two lower than it otherwise
			' would.
			If StdChoosen = 2 Or StdChoosen = 4 Then c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl7_row3 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(27, Chains.CalJointPressureResult)) : ReDim Preserve lRows(UBound(lRows) + 1) : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl7_row4 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(27, Chains.AllowableJointPressureResult)) : ReDim Preserve lRows(UBound(lRows) + 1)
			' Corrected power and the two factors that follow are written whatever StdChoosen
			' holds.
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl7_row8 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(48, Chains.CorrectedPower)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl7_row9 : lRows(c).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(Chains.MultipleStrandFactor, "")) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl7_row10 : lRows(c).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(Chains.ToothCorrectionFactor, "")) : ReDim Preserve lRows(UBound(lRows) + 1)

			' The fifth sub-section has nine rows, none conditional, each formatted with the same
			' FormatUnit code and Chains.UOM.LengthPrecision.
			ChainCount = UBound(lSubSection)
			lSubSection(ChainCount).SubSectionHeading = groupDimensions1.Text
			lSubSection(ChainCount).SubSectionType = SubSection.CalculatedResultsSmall5Chain
			ReDim Preserve lSubSection(UBound(lSubSection) + 1)

			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl8_row1 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains.ChainPitchResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl8_row2 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains.MinRollerDiameterResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl8_row3 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains.MinWidthOverInnerPlateResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl8_row4 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains.MaxBearingPinBodyDiaResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl8_row5 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains.MinBushBoreResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl8_row6 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains.MinChainPitchDepthResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl8_row7 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains.MaxInnerPlateDepthResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl8_row8 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains.MaxWidthOverInnerLinkResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl8_row9 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains.MinWidthBetweenOuterPlateResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)

			' The sixth sub-section lists the maximum values per sprocket. Its heading joins the
			' group box caption and the radio button caption with " - ".
			ChainCount = UBound(lSubSection)
			lSubSection(ChainCount).SubSectionHeading = groupDimensions2.Text & " - " & radioMax.Text
			lSubSection(ChainCount).SubSectionType = SubSection.CalculatedResultsSmall6Chain
			ReDim Preserve lSubSection(UBound(lSubSection) + 1)

			' Rows follow label order row1, row2, row6, row3, row4, row5, so the seating radius
			' comes before the flank radius; the minimum section below uses the same order.
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = vbNewLine & SEListControl9_header2 : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row1 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(0).TipDiameter_MaxResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row2 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(2, Chains(0).RollerSeatingAngle_MaxResult)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row6 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(0).RollerSeatingRadius_MaxResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row3 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(0).ToothFlankRadius_MaxResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			' In the maximum section the row4 label always gets the placeholder; the minimum
			' section fills the same label with the root diameter instead.
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row4 : lRows(c).RowValue = " - " : ReDim Preserve lRows(UBound(lRows) + 1)
			' For the first sprocket, the shroud diameter row is written only when
			' Chains.CurrentDimension converts to zero. The second and third sprocket blocks write
			' it without that check.
			If CInt(Chains.CurrentDimension) = 0 Then c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row5 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(0).AbsMaxShroudDiaResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)

			' The second sprocket's maximum block is unconditional and matches the first except
			' for the shroud diameter check.
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = vbNewLine & SEListControl9_header3 : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row1 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(1).TipDiameter_MaxResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row2 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(2, Chains(1).RollerSeatingAngle_MaxResult)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row6 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(1).RollerSeatingRadius_MaxResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row3 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(1).ToothFlankRadius_MaxResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row4 : lRows(c).RowValue = " - " : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row5 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(1).AbsMaxShroudDiaResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)

			' The third sprocket's maximum values are emitted only with three or more sprockets.
			' The block runs to the End If that closes the last row of this group.
			If Chains.NumOfSprocketsInput >= 3 Then : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = vbNewLine & SEListControl9_header4 : ReDim Preserve lRows(UBound(lRows) + 1)
				c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row1 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(2).TipDiameter_MaxResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
				c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row2 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(2, Chains(2).RollerSeatingAngle_MaxResult)) : ReDim Preserve lRows(UBound(lRows) + 1)
				c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row6 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(2).RollerSeatingRadius_MaxResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
				c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row3 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(2).ToothFlankRadius_MaxResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
				c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row4 : lRows(c).RowValue = " - " : ReDim Preserve lRows(UBound(lRows) + 1)
				c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row5 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(2).AbsMaxShroudDiaResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1) : End If

			' The seventh sub-section mirrors the sixth for the minimum values, with the same
			' header rows, label order and sprocket-count check.
			ChainCount = UBound(lSubSection)
			lSubSection(ChainCount).SubSectionHeading = groupDimensions2.Text & " - " & radioMin.Text
			lSubSection(ChainCount).SubSectionType = SubSection.CalculatedResultsSmall7Chain
			ReDim Preserve lSubSection(UBound(lSubSection) + 1)

			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = vbNewLine & SEListControl9_header2 : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row1 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(0).TipDiameter_MinResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row2 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(2, Chains(0).RollerSeatingAngle_MinResult)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row6 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(0).RollerSeatingRadius_MinResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row3 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(0).ToothFlankRadius_MinResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			' Here row4 carries the root diameter and row5 gets the placeholder, the reverse of
			' the maximum section. No row in this section depends on CurrentDimension.
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row4 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(0).RootDiameterResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row5 : lRows(c).RowValue = " - " : ReDim Preserve lRows(UBound(lRows) + 1)

			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = vbNewLine & SEListControl9_header3 : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row1 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(1).TipDiameter_MinResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row2 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(2, Chains(1).RollerSeatingAngle_MinResult)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row6 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(1).RollerSeatingRadius_MinResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row3 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(1).ToothFlankRadius_MinResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row4 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(1).RootDiameterResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row5 : lRows(c).RowValue = " - " : ReDim Preserve lRows(UBound(lRows) + 1)

			' As in the maximum section, the third sprocket is included only with three or more
			' sprockets.
			If Chains.NumOfSprocketsInput >= 3 Then : c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = vbNewLine & SEListControl9_header4 : ReDim Preserve lRows(UBound(lRows) + 1)
				c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row1 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(2).TipDiameter_MinResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
				c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row2 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(2, Chains(2).RollerSeatingAngle_MinResult)) : ReDim Preserve lRows(UBound(lRows) + 1)
				c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row6 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(2).RollerSeatingRadius_MinResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
				c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row3 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(2).ToothFlankRadius_MinResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
				c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row4 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains(2).RootDiameterResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
				c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl9_row5 : lRows(c).RowValue = " - " : ReDim Preserve lRows(UBound(lRows) + 1) : End If


			' The eighth and last sub-section lists tooth-width values read from Chains, none
			' conditional. Labels go from row2 to row5 and skip row3 and row4.
			ChainCount = UBound(lSubSection)
			lSubSection(ChainCount).SubSectionHeading = groupDimensions3.Text
			lSubSection(ChainCount).SubSectionType = SubSection.CalculatedResultsSmall8Chain
			ReDim Preserve lSubSection(UBound(lSubSection) + 1)

			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl10_row1 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains.ToothWidthDimensionsResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl10_row2 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains.ToothSideReliefResult, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl10_row5 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains.WidthOverTeeth, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl10_row6 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains.TransversePitch, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)
			c = c + 1 : lRows(c).SubSectionType = lSubSection(ChainCount).SubSectionType : lRows(c).RowText = SEListControl10_row7 : lRows(c).RowValue = Convert.ToString(m_objApplication.UnitsOfMeasure.FormatUnit(1, Chains.ToothSideRadius, Chains.UOM.LengthPrecision)) : ReDim Preserve lRows(UBound(lRows) + 1)

			' Returns the index of the last row actually filled; the slot after it, created by the
			' final ReDim, is left empty. Example: if lRowsStartIndex is 10 and 57 rows were
			' written, c ends at 66 and lRowsLastIndex becomes 66.
			lRowsLastIndex = c

		Catch ex As Exception
		Finally
			' This runs on both success and failure, so the reference to the Solid Edge document
			' is dropped either way. If GetObject failed, the variable is still Nothing here.
			m_objApplication = Nothing

		End Try

	End Sub

End Class
End Namespace
