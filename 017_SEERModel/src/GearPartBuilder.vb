Option Strict Off
Option Explicit On

Imports System.Globalization
Imports System.IO

''' <summary>
''' The steps the gear model routines (clsSpurGearModel, clsRackGearModel, clsWormGearsModel) share:
''' write the computed dimensions into the active part's variables, add the tooth feature and its
''' pattern to the part's design model and report their system names, and find or add the
''' tagged assembly relations between two placed gears.
''' </summary>
Friend Module GearPartBuilder

    ''' <summary>The active document of the running host.</summary>
    Friend Function ActiveDocument() As Object
        Return GetObject(, "SolidEdge.Application").ActiveDocument
    End Function

    ''' <summary>
    ''' Writes every named entry of the dimension table (a dim_array of any model class) into the
    ''' document's variables, as invariant number text in the document's units (mm, degrees).
    ''' </summary>
    Friend Sub EditVariables(ByVal objDoc As Object, ByVal dims As IEnumerable)
        If dims Is Nothing Then Exit Sub
        For Each d As Object In dims
            If d.dim_name <> "" Then
                objDoc.Variables.Edit(d.dim_name, CDbl(d.dim_value).ToString("R", CultureInfo.InvariantCulture))
            End If
        Next
    End Sub

    ''' <summary>Writes one variable as invariant number text.</summary>
    Friend Sub EditVariable(ByVal objDoc As Object, ByVal name As String, ByVal value As Double)
        objDoc.Variables.Edit(name, value.ToString("R", CultureInfo.InvariantCulture))
    End Sub

    ''' <summary>
    ''' True when a tooth profile (x, y pairs) has at least two points and every value is a number.
    ''' </summary>
    Friend Function ProfileIsUsable(ByVal points() As Double) As Boolean
        If points Is Nothing OrElse points.Length < 4 Then Return False
        For Each v As Double In points
            If Double.IsNaN(v) OrElse Double.IsInfinity(v) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Adds the tooth feature (of the given host feature kind, e.g. "SweptCutout") and its pattern
    ''' of <paramref name="teeth"/> occurrences to the first design model, the pattern suppressed
    ''' when there is only one tooth, and the tooth count as variable NoOfTeeth. When the part has
    ''' a simplified model, the simplified body (an extruded protrusion) and its bore (an extruded
    ''' cutout) are added there. Gives back the new features' system names. Returns 0, or 1 when
    ''' the document has no design model.
    ''' </summary>
    Friend Function AddToothAndPattern(ByVal objDoc As Object, ByVal toothKind As String, ByVal teeth As Double,
                                       ByRef toothSystemName As String, ByRef patternSystemName As String,
                                       ByRef simplyProtSystemName As String, ByRef simplyCutSystemName As String) As Short
        If objDoc.Models.Count < 1 Then Return 1
        Dim objModel As Object = objDoc.Models.Item(1)

        toothSystemName = AddFeature(objDoc, objModel, toothKind, "Tooth").SystemName
        Dim pattern As Object = AddFeature(objDoc, objModel, "Pattern", "ToothPattern")
        pattern.Suppress = (teeth < 2)
        patternSystemName = pattern.SystemName
        EditVariable(objDoc, "NoOfTeeth", Math.Round(teeth))

        simplyProtSystemName = ""
        simplyCutSystemName = ""
        If objDoc.SimplifiedModels.Count >= 1 Then
            Dim objSimple As Object = objDoc.SimplifiedModels.Item(1)
            simplyProtSystemName = AddFeature(objDoc, objSimple, "ExtrudedProtrusion", "SimplifiedBody").SystemName
            simplyCutSystemName = AddFeature(objDoc, objSimple, "ExtrudedCutout", "SimplifiedBore").SystemName
        End If
        Return 0
    End Function

    ''' <summary>Adds a feature with a system name no other feature of the part has (kind_number).</summary>
    Friend Function AddFeature(ByVal objDoc As Object, ByVal objModel As Object, ByVal kind As String, ByVal name As String) As Object
        Dim n As Integer = 0
        Dim systemName As String
        Do
            n += 1
            systemName = kind & "_" & n.ToString(CultureInfo.InvariantCulture)
        Loop While HasSystemName(objDoc, systemName)
        Return objModel.AddFeature(kind, name, systemName)
    End Function

    Private Function HasSystemName(ByVal objDoc As Object, ByVal systemName As String) As Boolean
        For Each models As Object In New Object() {objDoc.Models, objDoc.SimplifiedModels}
            For Each m As Object In models
                For Each f As Object In m.List
                    If f.SystemName = systemName Then Return True
                Next
            Next
        Next
        Return False
    End Function

    ''' <summary>Sets the suppressed state of the first feature of the design model with this edge-bar name.</summary>
    Friend Sub SuppressFeature(ByVal objDoc As Object, ByVal featureName As String, ByVal suppressed As Boolean)
        For Each f As Object In objDoc.Models.Item(1).List
            If f.Name = featureName Then
                f.Suppress = suppressed
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>The name of the last occurrence of the active assembly that places this file, or "".</summary>
    Friend Function OccurrenceOf(ByVal objAsm As Object, ByVal fileName As String) As String
        Dim found As String = ""
        Dim wanted As String = FileNameOf(fileName)
        For Each occ As Object In objAsm.Occurrences
            If String.Equals(FileNameOf(occ.OccurrenceFileName), wanted, StringComparison.OrdinalIgnoreCase) Then
                found = occ.Name
            End If
        Next
        Return found
    End Function

    ''' <summary>The file name of a path written with either separator.</summary>
    Friend Function FileNameOf(ByVal path As String) As String
        If path Is Nothing Then Return ""
        Dim parts() As String = path.Split("\"c, "/"c)
        Return parts(UBound(parts))
    End Function

    ''' <summary>
    ''' The relation of the assembly tagged with this attribute set between the two occurrences
    ''' (either order); when there is none, a new one of the given kind carrying the tag.
    ''' </summary>
    Friend Function TaggedRelation(ByVal objAsm As Object, ByVal attributeSet As String, ByVal kind As String,
                                   ByVal occ1 As String, ByVal occ2 As String, ByVal addIfMissing As Boolean) As Object
        For Each rel As Object In objAsm.Relations3d
            If rel.IsAttributeSetPresent(attributeSet) AndAlso
               ((rel.Occurrence1 = occ1 AndAlso rel.Occurrence2 = occ2) OrElse (rel.Occurrence1 = occ2 AndAlso rel.Occurrence2 = occ1)) Then
                Return rel
            End If
        Next
        If Not addIfMissing Then Return Nothing
        Dim newRel As Object = objAsm.Relations3d.Add(kind, occ1, occ2)
        newRel.AttributeSets.Add(attributeSet)
        Return newRel
    End Function

End Module
