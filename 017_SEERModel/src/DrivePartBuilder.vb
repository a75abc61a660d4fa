Option Strict Off
Option Explicit On

''' <summary>
''' The steps the drive model routines (clsChainsModel, clsSyncBeltsModel, clsVBeltsModel) share
''' beside those of GearPartBuilder: place the tagged relations between the occurrences of two
''' wheels of a drive (a gear relation for the ratio, an axial relation whose offset is the centre
''' distance), as the RSE_EditAssemblyRelationships_* routines of those classes find and edit them.
''' </summary>
Friend Module DrivePartBuilder

    ''' <summary>
    ''' Adds (or finds) the relations between the last occurrences of two files in the assembly: the
    ''' gear relation tagged gearTag (none when gearTag is "") with the two ratio values, and the
    ''' axial relation tagged axialTag with the centre distance as its offset. Raises an error when
    ''' either file is not placed in the assembly.
    ''' </summary>
    Friend Sub PlaceDrivePair(ByVal objAsm As Object, ByVal file1 As String, ByVal file2 As String,
                              ByVal gearTag As String, ByVal ratio1 As Double, ByVal ratio2 As Double,
                              ByVal axialTag As String, ByVal centreDistance As Double)
        Dim occ1 As String = OccurrenceOf(objAsm, file1)
        Dim occ2 As String = OccurrenceOf(objAsm, file2)
        If occ1 = "" OrElse occ2 = "" Then
            Throw New ArgumentException("The wheels " & FileNameOf(file1) & " and " & FileNameOf(file2) & " are not both placed in the assembly.")
        End If
        If gearTag <> "" Then
            Dim gearRel As Object = TaggedRelation(objAsm, gearTag, "Gear", occ1, occ2, True)
            gearRel.RatioValue1 = ratio1
            gearRel.RatioValue2 = ratio2
        End If
        Dim axialRel As Object = TaggedRelation(objAsm, axialTag, "Axial", occ1, occ2, True)
        axialRel.Offset = centreDistance
    End Sub

End Module
