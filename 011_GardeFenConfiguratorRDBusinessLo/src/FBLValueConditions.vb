Imports GardeFen.Configurator.RDFoundationModel
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate
Imports GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate.TypeRD
Imports GardeFen.VisualBasic.Utility
Public Class FBLValueConditions


  'Evaluate if multiple condititons

  Public Shared Function EvalList(
  ByVal oConditions As System.Collections.IEnumerable,
  ByVal SemEnv As FMSemanticEnv,
  ByVal RunEnv As FMRuntimeEnv,
  ByRef resultItem As ResultItem) As Boolean

    Try


      'Initialize output
10:
      resultItem = ResultItem.Ok()

      'No conditions, return true
20:
      ' A missing list holds no condition, so it passes with an Ok result.
      If oConditions Is Nothing Then Return True

      'Split the conditions according to theart operator
      Dim orConditions As New System.Collections.ArrayList(3)
      Dim andConditions As New System.Collections.ArrayList(3)
      Dim bEmpty = True

30:
      For Each oCndition As FMValueCondition In oConditions

40:
        ' Conditions with value TVA are skipped and do not count, so a list holding only such
        ' conditions passes as an empty list.
        If oCndition.ValueCond = E_THREESTATE_VALUE.TVA Then Continue For

        bEmpty = False

        Select Case oCndition.Operator
          Case E_CONDITION_OPER.OR
50:
            orConditions.Add(oCndition)
          Case Else
60:
            andConditions.Add(oCndition)
        End Select

      Next

      'If empty return true
      If bEmpty Then Return True

      'Process OR conditions first
      'True if one condition is true
100:
      For Each ocond As FMValueCondition In orConditions

        'Eval the condition
        Dim oResult As FMValue = FBLExps.EvalBoolExpNoClone(ocond.DefCond, SemEnv, RunEnv, resultItem)
110:
        ' An evaluation failure stops the whole list and leaves the failure in resultItem.
        If resultItem.IsFail Then Return False

        'Get condition value
140:
        Dim oActVal As FMValue = FMValue.NewBoolean(ocond.ValueCond)

150:
        ' The first OR condition that matches its expected value returns True at once, and the
        ' remaining OR and all AND conditions are never evaluated.
        If oResult.Base.GetBool() = oActVal.Base.GetBool() Then Return True

      Next

180:
      ' No OR condition matched, and without AND conditions nothing is left that could hold.
      If andConditions.Count = 0 Then Return False

      'Process AND conditions
200:
      For Each ocond As FMValueCondition In andConditions

        'Eval the condition
        Dim oResult As FMValue = FBLExps.EvalBoolExpNoClone(ocond.DefCond, SemEnv, RunEnv, resultItem)
270:
        If resultItem.IsFail Then
280:
          Return False
        End If

        'Get condition vlaue
310:
        Dim oActVal As FMValue = FMValue.NewBoolean(ocond.ValueCond)
320:
        ' Every AND condition must match its expected value, and the first mismatch returns False.
        If oResult.Base.GetBool() <> oActVal.Base.GetBool() Then Return False


      Next

400:
      Return True


    Catch ex As Exception
      VBNetUtility.ErrHandlerRaise(ex, "")
    End Try

  End Function

  Public Shared Function SemanticCheck(
  ByVal oCondition As FMValueCondition,
  ByVal SemEnv As FMSemanticEnv,
  ByRef resItem As ResultItem) As Boolean

    Dim oExp As SFMExp
    Dim resType As FMType

    'Get the condition expression
    oExp = oCondition.DefCond
    resItem = ResultItem.Ok()

    resType = FBLExps.Check(oExp, SemEnv, False, Nothing, resItem)
    If resItem.IsOk = False Then Return False

    'If the type is unknown, fail the check
    If resType Is Nothing Then
      resItem = ResultItem.Fail("condition expression return an unknown type")
      Return False
    End If

    If resType.IsBaseType = False OrElse resType.baseType <> E_BASETYPE.BOOLEAN Then
      resItem = ResultItem.Fail("condition expression do not return a boolean type")
      Return False
    End If

    Return True

  End Function

End Class
