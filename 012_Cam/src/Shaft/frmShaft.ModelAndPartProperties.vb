' Turns the form's list of shaft sections into named dimensions and feature macros for a Solid
' Edge shaft model, and stores or reads the form's parameter string as a document property.
' ModelABlock walks mShaft twice. In the first pass every section adds a base macro and three base
' dimensions. In the second pass each groove, keyway, locknut groove or cone section appends its
' own entries, all in millimetres, before clsShaftsModel builds the part into the given file. When
' EditFlag is set, it first suppresses the active part's revolved protrusions, and
' Get_SEProperties and Let_SEProperties move the SEER_Parameters text through seperate_Data and
' concat_Data.
Imports SEERModel

Namespace Shaft
Partial Friend Class frmShaft
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The result is Err.Number, so 0 means the model call finished without a runtime error.
    ''' </summary>
    Public Function ModelABlock(ByVal parFileName As String) As Short
        '******************
        'This is the method
        'that takes all the
        'attributes of the
        'component we want
        'and sends the data
        'to the
        'shafts model
        'so that it will
        'create the component
        '*****************

        'Type Variables
        Dim template As String
        Dim lModelResult As Short

        ' No Exit Function comes before ErrorHandler, so the normal path also falls into it, where
        ' Err.Number is 0; an error jumps there with its own number.
        On Error GoTo ErrorHandler

        ' Entries fill from index 1, leaving index 0 here and in Macros unused. Each section takes
        ' three base entries plus up to six feature entries, so the 250 dimension slots and 41
        ' macro slots bound what one model can hold.
        Dim dimList(250) As clsShaftsModel.dim_array
        Dim mRSE As New clsShaftsModel

        Dim Macros(41) As String
        ' These are indexed 1 to mShaft.Count, so more than 25 sections raises an out-of-range
        ' error that ends in ErrorHandler.
        Dim dRodDiameter(25) As Double

        Dim dFlangeDiameter(25) As Double
        Dim dFlangeLength(25) As Double

        Dim lRevolveFlag, lIndexX, lListItem As Short

        Dim seDocument As SolidEdge.Part.Interop.Model


        Dim lStarIndexX As Short
        Dim lLinkingDist As Double
        Dim lcount As Short
        Dim lcount2 As Short
        Dim lShafCount As Short

        Dim xIndex As Short
        Dim ogIndex As Short
        Dim ilIndex As Short
        Dim kwIndex As Short
        If EditFlag Then
            ' GetObject attaches to the already running Solid Edge, and the first model of the
            ' active part document holds the features to be suppressed.
            seDocument = CType(CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument, SolidEdge.Part.Interop.PartDocument).Models.Item(1)

            lRevolveFlag = CType(seDocument.RevolvedProtrusions.Count, Short)
            lListItem = 1
            ' Revolved protrusions are 1-based, and every one is suppressed before the new
            ' dimensions are sent.
            While lListItem <= lRevolveFlag

                seDocument.RevolvedProtrusions.Item(lListItem).Suppress = True
                lListItem = lListItem + 1

            End While

        End If


        lShafCount = mShaft.Count


        For lcount = 1 To lShafCount
            ' Section values are multiplied by 1000, so a Length of 0.05 becomes 50. Rod and
            ' flange diameter both come from the same Diameter.
            dRodDiameter(lcount) = mShaft(lcount).Diameter * 1000
            dFlangeLength(lcount) = mShaft(lcount).Length * 1000
            dFlangeDiameter(lcount) = mShaft(lcount).Diameter * 1000
        Next lcount

        lIndexX = 1
        lStarIndexX = 1

        ' lIndexX and lStarIndexX carry on into the feature loop, so features are appended after
        ' all base entries. For example, three sections give base_1 to base_3 and dimList 1 to 9,
        ' leaving lIndexX at 10.
        For lcount = 1 To lShafCount
            Macros(lStarIndexX) = "base_" & Trim(Str(lcount))
            lStarIndexX = lStarIndexX + 1
            dimList(lIndexX).dim_name = ("shbase_l_" & Trim(Str(lcount)))
            dimList(lIndexX).dim_value = dFlangeLength(lcount)
            dimList(lIndexX + 1).dim_name = ("shbase_con_r1_" & Trim(Str(lcount)))
            dimList(lIndexX + 1).dim_value = dFlangeDiameter(lcount) / 2
            dimList(lIndexX + 2).dim_name = ("shbase_r_" & Trim(Str(lcount)))
            dimList(lIndexX + 2).dim_value = dRodDiameter(lcount) / 2

            lIndexX = lIndexX + 3

        Next lcount


        xIndex = 1
        ogIndex = 1
        ilIndex = 1
        kwIndex = 1

        For lcount = 1 To lShafCount
            If mShaft(lcount).SectionType = ShaftsSections.SectionTypes.shaftRingGroove Then
                Macros(lStarIndexX) = "rw_" & Trim(Str(xIndex))
                lStarIndexX = lStarIndexX + 1
                dimList(lIndexX).dim_name = ("shrw_dist_" & Trim(Str(xIndex)))
                ' The distance is the summed length of the preceding sections plus an offset
                ' inside this section. With lengths 50 and 30 and an ActiveLength of 0.01 on
                ' section 2, FeatureSide True gives 50 + 10 = 60.
                lLinkingDist = 0
                If lcount > 1 Then
                    For lcount2 = 1 To (lcount - 1)
                        lLinkingDist = lLinkingDist + dFlangeLength(lcount2)
                    Next lcount2
                End If
                If mShaft(lcount).FeatureSide = True Then

                    dimList(lIndexX).dim_value = lLinkingDist + (mShaft(lcount).ActiveLength * 1000)

                ElseIf mShaft(lcount).FeatureSide = False Then

                    dimList(lIndexX).dim_value = lLinkingDist + (mShaft(lcount).LengthN * 1000)

                End If

                dimList(lIndexX + 1).dim_name = ("shrw_rad_" & Trim(Str(xIndex)))
                dimList(lIndexX + 1).dim_value = ((mShaft(lcount).GrooveDiameter) * 1000) / 2
                dimList(lIndexX + 2).dim_name = ("shrw_r_" & Trim(Str(xIndex)))
                dimList(lIndexX + 2).dim_value = dRodDiameter(lcount) / 2
                dimList(lIndexX + 3).dim_name = ("shrw_m_" & Trim(Str(xIndex)))
                dimList(lIndexX + 3).dim_value = (mShaft(lcount).GrooveWidth * 1000)

                xIndex = xIndex + 1
                lIndexX = lIndexX + 4

            ElseIf mShaft(lcount).SectionType = ShaftsSections.SectionTypes.shaftKeyway Then

                Macros(lStarIndexX) = "kw_" & Trim(Str(ogIndex))
                lStarIndexX = lStarIndexX + 1
                dimList(lIndexX).dim_name = ("shkw_dist_" & Trim(Str(ogIndex)))

                lLinkingDist = 0

                ' False measures from the section's near end. True sums the lengths through this
                ' section and measures back from its far end, less the keyway length. With lengths
                ' 50 and 30, a DistanceFromEdge of 0.005 and a KeywayLength of 0.02 on section 2,
                ' this gives 80 - 5 - 20 = 55.
                If mShaft(lcount).FeatureSide = False Then

                    If lcount > 1 Then
                        For lcount2 = 1 To (lcount - 1)

                            lLinkingDist = lLinkingDist + dFlangeLength(lcount2)

                        Next lcount2
                    End If
                    dimList(lIndexX).dim_value = lLinkingDist + (mShaft(lcount).DistanceFromEdge * 1000)

                ElseIf mShaft(lcount).FeatureSide = True Then

                    If lcount >= 1 Then

                        For lcount2 = 1 To lcount

                            lLinkingDist = lLinkingDist + dFlangeLength(lcount2)

                        Next lcount2

                    End If
                    dimList(lIndexX).dim_value = lLinkingDist - (mShaft(lcount).DistanceFromEdge * 1000) - (mShaft(lcount).KeywayLength * 1000)
                End If


                ' The slots are written out of order, but they stay distance +0, length +1, width
                ' +2, offset +3 and depth +4, five in all to match the advance of 5.
                dimList(lIndexX + 2).dim_name = ("shkw_b_" & Trim(Str(ogIndex)))
                dimList(lIndexX + 2).dim_value = mShaft(lcount).KeywayWidth * 1000
                dimList(lIndexX + 1).dim_name = ("shkw_l_" & Trim(Str(ogIndex)))
                dimList(lIndexX + 1).dim_value = (mShaft(lcount).KeywayLength * 1000)
                dimList(lIndexX + 3).dim_name = ("shkw_of_" & Trim(Str(ogIndex)))
                dimList(lIndexX + 3).dim_value = (dRodDiameter(lcount) / 2)
                dimList(lIndexX + 4).dim_name = ("shkw_dep_" & Trim(Str(ogIndex)))
                dimList(lIndexX + 4).dim_value = (mShaft(lcount).KeywayDepth * 1000)

                ogIndex = ogIndex + 1
                lIndexX = lIndexX + 5

            ElseIf mShaft(lcount).SectionType = ShaftsSections.SectionTypes.shaftLocknutGroove _
                                                                  And mShaft(lcount).FeatureSide = False Then

                If lcount > 1 And ilIndex = 0 Then
                    ilIndex = ilIndex + 1
                    MsgBox(errorStringPartCreation, MsgBoxStyle.Critical, ComponentTitle)

                End If


                ' ilIndex numbers the near-side locknut grooves apart from the far-side ones
                ' counted by kwIndex, so each kind gets its own macro and dimension suffixes.
                Macros(lStarIndexX) = "lockway_" & Trim(Str(ilIndex))
                lStarIndexX = lStarIndexX + 1

                dimList(lIndexX).dim_name = ("shln_rad_" & Trim(Str(ilIndex)))
                dimList(lIndexX).dim_value = dRodDiameter(lcount) / 2
                dimList(lIndexX + 1).dim_name = ("shln_l_" & Trim(Str(ilIndex)))
                dimList(lIndexX + 1).dim_value = (mShaft(lcount).ActiveGrooveLength * 1000)
                dimList(lIndexX + 2).dim_name = ("shln_t_" & Trim(Str(ilIndex)))
                dimList(lIndexX + 2).dim_value = mShaft(lcount).GrooveDepth * 1000
                dimList(lIndexX + 3).dim_name = ("shln_r_" & Trim(Str(ilIndex)))
                dimList(lIndexX + 3).dim_value = mShaft(lcount).Radius * 1000
                dimList(lIndexX + 4).dim_name = ("shln_dep_" & Trim(Str(ilIndex)))
                dimList(lIndexX + 4).dim_value = mShaft(lcount).GrooveWidth * 1000

                ' A sixth entry, the start distance, is written only while ilIndex is positive.
                ' lIndexX must advance by the number of entries actually written, or the next
                ' feature overwrites them or leaves a gap.
                If ilIndex > 0 Then

                    dimList(lIndexX + 5).dim_name = ("shln_dist_" & Trim(Str(ilIndex)))
                    lLinkingDist = 0
                    If lcount > 1 Then
                        For lcount2 = 1 To lcount - 1
                            lLinkingDist = lLinkingDist + dFlangeLength(lcount2)
                        Next lcount2
                    End If
                    dimList(lIndexX + 5).dim_value = lLinkingDist

                    lIndexX = lIndexX + 6
                Else
                    lIndexX = lIndexX + 5
                End If


                ilIndex = ilIndex + 1



            ElseIf mShaft(lcount).SectionType = ShaftsSections.SectionTypes.shaftLocknutGroove _
                                                              And mShaft(lcount).FeatureSide = True Then



                Macros(lStarIndexX) = "lockwayr_" & Trim(Str(kwIndex))
                lStarIndexX = lStarIndexX + 1

                dimList(lIndexX).dim_name = ("shlnr_rad_" & Trim(Str(kwIndex)))
                dimList(lIndexX).dim_value = dRodDiameter(lcount) / 2
                dimList(lIndexX + 1).dim_name = ("shlnr_l_" & Trim(Str(kwIndex)))
                dimList(lIndexX + 1).dim_value = (mShaft(lcount).ActiveGrooveLength * 1000)
                dimList(lIndexX + 2).dim_name = ("shlnr_t_" & Trim(Str(kwIndex)))
                dimList(lIndexX + 2).dim_value = mShaft(lcount).GrooveDepth * 1000
                dimList(lIndexX + 3).dim_name = ("shlnr_r_" & Trim(Str(kwIndex)))
                dimList(lIndexX + 3).dim_value = mShaft(lcount).Radius * 1000

                dimList(lIndexX + 4).dim_name = ("shlnr_dep_" & Trim(Str(kwIndex)))
                dimList(lIndexX + 4).dim_value = mShaft(lcount).GrooveWidth * 1000
                dimList(lIndexX + 5).dim_name = ("shlnr_dist_" & Trim(Str(kwIndex)))
                ' Far-side grooves sum the lengths through the current section, which places them
                ' at its far end. With lengths 50 and 30 and the groove on section 2, this gives
                ' 80.
                lLinkingDist = 0

                For lcount2 = 1 To lcount
                    lLinkingDist = lLinkingDist + dFlangeLength(lcount2)
                Next lcount2

                dimList(lIndexX + 5).dim_value = lLinkingDist

                lIndexX = lIndexX + 6


                kwIndex = kwIndex + 1

            ElseIf mShaft(lcount).SectionType = ShaftsSections.SectionTypes.shaftcone Then

                ' A cone adds no macro. It appends a second entry with the same name as this
                ' section's base cone radius, carrying half the second cone diameter.
                dimList(lIndexX).dim_name = ("shbase_con_r1_" & Trim(Str(lcount)))
                dimList(lIndexX).dim_value = (mShaft(lcount).SecondConeDiameter * 1000) / 2
                lIndexX = lIndexX + 1

            End If

        Next lcount

        ' lModelResult is not read afterwards, and the function's result comes only from
        ' Err.Number.
        mRSE.RSE_ShaftsModel(template, dimList, Macros, parFileName, lModelResult)


ErrorHandler:
        ModelABlock = Err.Number
        ' This releases the COM reference on both the success path and the error path.
        seDocument = Nothing

    End Function
    ''' <summary>
    ''' Reads the SEER_Parameters custom property of the single selected part occurrence and hands
    ''' its text to seperate_Data. Any exception, including having no running Solid Edge, only sets
    ''' loadStatus to ld_LoadingError.
    ''' </summary>
    Private Sub Get_SEProperties()
        Try

            Dim seApp As SolidEdge.Framework.Interop.Application = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
            Dim seDocument As SolidEdge.Framework.Interop.SolidEdgeDocument = CType(seApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            Dim seSelectSet As SolidEdge.Framework.Interop.SelectSet = seApp.ActiveDocument.SelectSet

            ' OrElse stops at the count test, so an empty selection never calls Item(1). Any exception
            ' raised here goes to the Catch.
            If seSelectSet.Count <> 1 OrElse seSelectSet.Item(1).Type <> SolidEdge.Framework.Interop.ObjectType.igPart Then
                Exit Sub
            End If

            Dim valueProp As Object = seSelectSet.Item(1).OccurrenceDocument.Properties("Custom")("SEER_Parameters").Value
            seperate_Data(valueProp)

        Catch ex As Exception
            loadStatus = ComponentSavedStatus.ld_LoadingError

        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Writes concat_Data as SEER_Parameters into the active document's fourth property set, chosen
    ''' by position, while Get_SEProperties reads from the set named Custom. No error handling is
    ''' done, so a failing GetObject or Add reaches the caller.
    ''' </summary>
    Private Sub Let_SEProperties()
        Dim seApp As SolidEdge.Framework.Interop.Application = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
        seApp.ActiveDocument.Properties.Item(4).Add("SEER_Parameters", concat_Data)
    End Sub

End Class
End Namespace
