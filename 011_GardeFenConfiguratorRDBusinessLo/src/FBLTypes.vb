' Validates a raw input string against a rule that can be none, a value list, a min/max range or a
' user-defined boolean expression. It also resolves a dotted field path through nested structure
' types and tests whether two types are compatible. Types are resolved through the semantic
' environment, and expressions are evaluated against the runtime environment. Evaluation and
' lookup failures come back through the ByRef ResultItem, and caught exceptions go to
' ErrHandlerRaise.
Imports GardeFen.Configurator.RDFoundationModel

Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.VisualBasic.Utility
Imports GardeFen.ExpressionLanguage

Public Class FBLTypes

  ''' <summary>
  ''' When evaluating a bound or user expression fails, the failure is left in result and the
  ''' function returns False, so callers must inspect result to tell an invalid value from an
  ''' evaluation error.
  ''' </summary>
  Public Shared Function ValidationCheck(
  ByVal value As String,
  ByVal valueType As String,
  ByVal inputValidation As SFMUIInputValidation,
  ByVal valueList As String(),
  ByVal semEnv As FMSemanticEnv,
  ByVal runEnv As FMRuntimeEnv,
  ByRef result As ResultItem) As Boolean

    Try
      Dim bResult = True

10:
      ' With no declared type, the value's shape picks it: "12" becomes double and "abc" becomes
      ' string.
      If valueType = "" Then valueType = VBNetUtility.IIfStr(VBNetUtility.IsNumeric(value), "double", "string")

20:
      Dim otype As FMType = semEnv.LookupType(valueType)

30:
      Select Case inputValidation.ValidationType

        Case GlobalsRD.Enumerate.E_INPUT_VALIDATION.NONE
          Return True

        Case GlobalsRD.Enumerate.E_INPUT_VALIDATION.LIST
35:
          ' An empty list puts no restriction on the value.
          If valueList.GetLength(0) = 0 Then Return True

40:
          For Each value1 As String In valueList
45:
            If value1 = value Then Return True
          Next
          Return False

        Case GlobalsRD.Enumerate.E_INPUT_VALIDATION.RANGE

          Dim oMin As SFMExp = inputValidation.MinExp
          Dim oMax As SFMExp = inputValidation.MaxExp

          'Eval the values
          Dim valMin As FMValue
60:
          ' An empty bound constant becomes an empty string value, which the checks below treat as
          ' an open end of the range.
          If oMin.IsEmptyConstant Then
            valMin = FMValue.NewString("")
          Else
            valMin = FBLExps.Eval(True, oMin, otype, semEnv, runEnv, result)
            If result.IsFail Then Return False
          End If

          Dim valMax As FMValue
70:
          If oMax.IsEmptyConstant Then
            valMax = FMValue.NewString("")
          Else
            valMax = FBLExps.Eval(True, oMax, otype, semEnv, runEnv, result)
            If result.IsFail Then Return False
          End If


80:
          ' With neither bound set, there is no range to enforce.
          If valMin.IsEmptyStringValue And valMax.IsEmptyStringValue Then Return True

85:
          ' A numeric value of type string is compared as a double, and a missing bound is widened
          ' to Double.MinValue or Double.MaxValue. For value "15", min 10 and no max, maxD becomes
          ' Double.MaxValue, and 15 lies in range, so the result is True.
          If valueType.ToLowerInvariant() = "string" AndAlso VBNetUtility.IsNumeric(value) Then
            Dim min As String = oMin.Text
            Dim max As String = oMax.Text
            Dim minD As Double = Double.MinValue
            Dim maxD As Double = Double.MaxValue
            If Not valMin.IsEmptyStringValue Then minD = valMin.Base.GetDbl()
            If Not valMax.IsEmptyStringValue Then maxD = valMax.Base.GetDbl()
            Dim valDblue As Double = VBNetUtility.CSafeDbl(value)
            If valDblue > maxD Then Return False
            If valDblue < minD Then Return False
            Return True
          End If


          Dim oValue As FMValue
90:
          ' Otherwise the value is evaluated as a constant of the target type, so CompareValues
          ' compares it with bounds evaluated to that same type; the max is checked before the
          ' min.
          oValue = FBLExps.Eval(True, SFMExp.NewConstant(value), otype, semEnv, runEnv, result)
          If result.IsFail Then Return False

100:
          If Not valMax.IsEmptyStringValue Then
105:
            If ELUtil.EvalUtil.CompareValues(oValue, valMax, runEnv) > 0 Then Return False
          End If

110:
          If Not valMin.IsEmptyStringValue Then
115:
            If ELUtil.EvalUtil.CompareValues(oValue, valMin, runEnv) < 0 Then Return False
          End If

          Return True

        Case GlobalsRD.Enumerate.E_INPUT_VALIDATION.USER_DEF

130:
          If inputValidation.ValExp.IsEmpty Then Return True

140:
          ' The expression is evaluated as a boolean, and its value is the verdict.
          Dim oVal As FMValue = FBLExps.Eval(True, inputValidation.ValExp, semEnv.Boolean, semEnv, runEnv, result)
          If result.IsFail Then Return False
          Return oVal.Base.GetBool()

        Case Else
      End Select

    Catch ex As Exception
      VBNetUtility.ErrHandlerRaise(ex, "")
    End Try
  End Function

  'Lookup a type field by full field name

  Public Shared Function LookupFieldRef(ByVal oType As FMType,
                              ByVal fieldRef As String,
                              ByVal semEnv As FMSemanticEnv,
                              ByRef resultItem As ResultItem
                              ) As FMType

    Try

100:
      ' Recursion stops once the path is used up. For "a.b", the field is "a" and the remainder is
      ' Substring(Min(3, 2)) = "b". Then "b" leaves Substring(Min(1, 2)) = "", which returns the
      ' type of b.
      If fieldRef = "" Then Return oType


      'Lookup field name in the structure
      Dim fieldName As String = fieldRef.Split("."c)(0)

200:
      ' Only structure types have fields, so any other type in the middle of the path fails with
      ' Nothing.
      If oType.isStructure = False Then
        resultItem = ResultItem.Fail(oType.Name & " is not a structure type")
        Return Nothing
      End If

300:
      Dim oField As FMField = semEnv.LookupField(oType.Name, fieldName)
      If oField Is Nothing Then
        resultItem = ResultItem.Fail("Field " & fieldName & " not found")
        Return Nothing
      End If

      'Get the type of the resulting field
400:
      Dim ofType As FMType = semEnv.LookupType(oField.TypeName)
500:
      If ofType Is Nothing Then
        resultItem = ResultItem.Fail("Field " & fieldName & " type not found")
        Return Nothing
      End If

      ' Call this fucntion recurively, obtaining the structure representing the field being pointed
600:
      Return LookupFieldRef(ofType, fieldRef.Substring(Math.Min(fieldRef.Length, fieldName.Length + 1)), semEnv, resultItem)

    Catch ex As Exception
      VBNetUtility.ErrHandlerRaise(ex, "")
    End Try

  End Function

  ''' <summary>
  ''' Return true if a type is to specific structure
  ''' </summary>
  Public Shared Function Compatibles(ByVal checkType As FMType, ByVal expectedType As FMType) As Boolean

    ' A basic expected type accepts any basic type. Structure and table types must match both in
    ' subtype and in name, and any other expected subtype yields False.
    Try

      Select Case expectedType.subType

        Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.BASIC
100:
          If checkType.subType = GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.BASIC Then Return True

        Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.STRUCTURE
200:
          If checkType.subType = GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.STRUCTURE And checkType.Name = expectedType.Name Then Return True

        Case GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.TABLE
300:
          If checkType.subType = GlobalsRD.Enumerate.TypeRD.E_SUBTYPE.TABLE And checkType.Name = expectedType.Name Then Return True

      End Select
      Return False

    Catch ex As Exception
      VBNetUtility.ErrHandlerRaise(ex, "")
    End Try

  End Function

End Class
