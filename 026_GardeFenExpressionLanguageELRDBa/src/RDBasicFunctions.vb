Imports System.ComponentModel
Imports GardeFen.Configurator.RDAppContext
Imports GardeFen.Configurator.RDFoundationModel
Partial Public Class RDBasicFunctions

    ''' <summary>
    ''' Decimal places kept by the trigonometric functions. Rounding removes floating-point
    ''' residue, so Cos(PI / 2) returns 0 instead of about 6.1E-17. Math.Round accepts at most
    ''' 15 digits.
    ''' </summary>
    Public Const MAX_DIGITS As Integer = 10


#Region "--- RDVar & RDProp functions for native data space support ---"

#Region "--- Model object functions ---"
    ''' <summary> Returns the value of the variable or dimension from a model type </summary>
    <Description("Returns the value of the variable or dimension from a model type"), Category("Models"), LicenseLevel(2)> _
    Public Shared Function [GetVar](model As FMValue, varname As String, env As FMRuntimeEnv) As Double
        Try
            Dim rv As Object = Nothing
            ' The request name must match the name the host handles. Arguments travel in an
            ' Object array in parameter order, and the answer comes back through rv.
            env.ExternalFuncRequest("GetVar", New Object() {model, varname}, rv)
            ' The Object result is converted to the return type inside the Try. A host value
            ' of the wrong type therefore fails as an InvalidCastException and is reported
            ' through the same execution error. A Nothing result becomes 0.
            Return rv
        Catch ex As Exception
            ' Any failure is rethrown as RDExecException with SafeInternalError, wrapping the
            ' original exception. This covers a Nothing env, an error raised by the host and a
            ' failed conversion of the result.
            Throw New GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException(GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException.ExceptionId.SafeInternalError, ex)
        End Try
    End Function

    ''' <summary> Returns the value of the given property by name from a model type </summary>
    <Description("Returns the value of the given property by name from a model type"), Category("Models"), LicenseLevel(2)> _
    Public Shared Function [GetProp](model As FMValue, propname As String, env As FMRuntimeEnv) As String
        Try
            Dim rv As Object = Nothing
            env.ExternalFuncRequest("GetProp", New Object() {model, propname}, rv)
            ' A Nothing result stays Nothing rather than becoming an empty string.
            Return rv
        Catch ex As Exception
            Throw New GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException(GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException.ExceptionId.SafeInternalError, ex)
        End Try
    End Function

    ''' <summary> Returns the material name applied to a model type </summary>
    <Description("Returns the material name applied to a model type"), Category("Models"), LicenseLevel(2)> _
    Public Shared Function GetMaterial(model As FMValue, env As FMRuntimeEnv) As String
        Try
            Dim rv As Object = Nothing
            env.ExternalFuncRequest("GetMaterial", New Object() {model}, rv)
            Return rv
        Catch ex As Exception
            Throw New GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException(GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException.ExceptionId.SafeInternalError, ex)
        End Try
    End Function

    ''' <summary> Returns the part mass recomputed from a model type </summary>
    <Description("Returns the part mass recomputed from a model type"), Category("Models"), LicenseLevel(1)> _
    Public Shared Function GetMass(model As FMValue, env As FMRuntimeEnv) As Double
        Try
            Dim rv As Object = Nothing
            env.ExternalFuncRequest("GetMass", New Object() {model}, rv)
            Return rv
        Catch ex As Exception
            Throw New GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException(GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException.ExceptionId.SafeInternalError, ex)
        End Try
    End Function

    ''' <summary> Returns the part volume recomputed from a model type </summary>
    <Description("Returns the part volume recomputed from a model type"), Category("Models"), LicenseLevel(1)> _
    Public Shared Function GetVolume(model As FMValue, env As FMRuntimeEnv) As Double
        Try
            Dim rv As Object = Nothing
            env.ExternalFuncRequest("GetVolume", New Object() {model}, rv)
            Return rv
        Catch ex As Exception
            Throw New GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException(GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException.ExceptionId.SafeInternalError, ex)
        End Try
    End Function

    ''' <summary> Returns the part area recomputed from a model type </summary>
    <Description("Returns the part area recomputed from a model type"), Category("Models"), LicenseLevel(1)> _
    Public Shared Function GetArea(model As FMValue, env As FMRuntimeEnv) As Double
        Try
            Dim rv As Object = Nothing
            env.ExternalFuncRequest("GetArea", New Object() {model}, rv)
            Return rv
        Catch ex As Exception
            Throw New GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException(GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException.ExceptionId.SafeInternalError, ex)
        End Try
    End Function

    ''' <summary> Returns the Origin vector (X,Y,Z) from a model type </summary>
    <Description("Returns the Origin vector (X,Y,Z) from a model type"), Category("Models"), LicenseLevel(2)> _
    Public Shared Function GetOrigin(model As FMValue, env As FMRuntimeEnv) As Double()
        Try
            Dim rv As Object = Nothing
            env.ExternalFuncRequest("GetOrigin", New Object() {model}, rv)
            ' The host must return an array of Double. Another array type cannot convert and
            ' ends in the execution error.
            Return rv
        Catch ex As Exception
            Throw New GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException(GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException.ExceptionId.SafeInternalError, ex)
        End Try
    End Function

    ''' <summary> Returns the X span of the bounding box from a model type </summary>
    <Description("Returns the X span of the bounding box from a model type"), Category("Models"), LicenseLevel(1)> _
    Public Shared Function GetBBoxSizeX(model As FMValue, env As FMRuntimeEnv) As Double
        Try
            Dim rv As Object = Nothing
            env.ExternalFuncRequest("GetBBoxSizeX", New Object() {model}, rv)
            Return rv
        Catch ex As Exception
            Throw New GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException(GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException.ExceptionId.SafeInternalError, ex)
        End Try
    End Function

    ''' <summary> Returns the Y span of the bounding box from a model type  </summary>
    <Description("Returns the Y span of the bounding box from a model type"), Category("Models"), LicenseLevel(1)> _
    Public Shared Function GetBBoxSizeY(model As FMValue, env As FMRuntimeEnv) As Double
        Try
            Dim rv As Object = Nothing
            env.ExternalFuncRequest("GetBBoxSizeY", New Object() {model}, rv)
            Return rv
        Catch ex As Exception
            Throw New GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException(GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException.ExceptionId.SafeInternalError, ex)
        End Try
    End Function

    ''' <summary> Returns the Z span of the bounding box from a model type  </summary>
    <Description("Returns the Z span of the bounding box from a model type"), Category("Models"), LicenseLevel(1)> _
    Public Shared Function GetBBoxSizeZ(model As FMValue, env As FMRuntimeEnv) As Double
        Try
            Dim rv As Object = Nothing
            env.ExternalFuncRequest("GetBBoxSizeZ", New Object() {model}, rv)
            Return rv
        Catch ex As Exception
            Throw New GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException(GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException.ExceptionId.SafeInternalError, ex)
        End Try
    End Function

    ''' <summary> Returns if there are one or more model selected </summary>
    <Description("Returns if there are one or more model selected"), Category("Models"), LicenseLevel(1)> _
    Public Shared Function GetSelectedCount(env As FMRuntimeEnv) As Integer
        Try
            Dim rv As Object = Nothing
            ' Requests without arguments still send an empty array, not Nothing.
            env.ExternalFuncRequest("GetSelectedCount", New Object() {}, rv)
            ' A Nothing result converts to 0.
            Return rv
        Catch ex As Exception
            Throw New GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException(GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException.ExceptionId.SafeInternalError, ex)
        End Try
    End Function

    ''' <summary> Returns the list of selected models into current assembly </summary>
    <Description("Returns the list of selected models into current assembly"), Category("Models"), FMValueReturnType("ModelType[]"), LicenseLevel(1)> _
    Public Shared Function GetSelectedModels(env As FMRuntimeEnv) As FMValue
        Try
            Dim rv As Object = Nothing
            env.ExternalFuncRequest("GetSelectedModels", New Object() {}, rv)
            Return rv
        Catch ex As Exception
            Throw New GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException(GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException.ExceptionId.SafeInternalError, ex)
        End Try
    End Function

    ''' <summary> Returns the last selected model into current assembly </summary>
    <Description("Returns the last selected model into current assembly"), Category("Models"), FMValueReturnType("ModelType"), LicenseLevel(1)> _
    Public Shared Function GetLastSelected(env As FMRuntimeEnv) As FMValue
        Try
            Dim rv As Object = Nothing
            env.ExternalFuncRequest("GetLastSelected", New Object() {}, rv)
            Return rv
        Catch ex As Exception
            Throw New GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException(GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException.ExceptionId.SafeInternalError, ex)
        End Try
    End Function

    ''' <summary> Returns the last placed model into current assembly </summary>
    <Description("Returns the last placed model into current assembly"), Category("Models"), FMValueReturnType("ModelType"), LicenseLevel(1)> _
    Public Shared Function GetLastPlaced(Optional DefaultModel As FMValue = Nothing, Optional env As FMRuntimeEnv = Nothing) As FMValue
        Try
            Dim rv As Object = Nothing
            ' DefaultModel is forwarded even when Nothing, so the host always receives one
            ' argument and decides what happens without a default.
            env.ExternalFuncRequest("GetLastPlaced", New Object() {DefaultModel}, rv)
            Return rv
        Catch ex As Exception
            Throw New GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException(GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException.ExceptionId.SafeInternalError, ex)
        End Try
    End Function

    ''' <summary> Returns the list of children models from specified or main assembly </summary>
    <Description("Returns the list of children models from specified or main assembly"), Category("Models"), FMValueReturnType("ModelType[]"), LicenseLevel(1)> _
    Public Shared Function GetChildModels(Optional AssemblyModel As FMValue = Nothing, Optional env As FMRuntimeEnv = Nothing) As FMValue
        Try
            Dim rv As Object = Nothing
            ' A Nothing AssemblyModel is still sent as the single argument, and the host
            ' chooses the assembly in that case.
            env.ExternalFuncRequest("GetChildModels", New Object() {AssemblyModel}, rv)
            Return rv
        Catch ex As Exception
            Throw New GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException(GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException.ExceptionId.SafeInternalError, ex)
        End Try
    End Function

    ''' <summary> Returns all values from the current loop model action </summary>
    <Description("Returns all values from the current loop model action"), Category("Models"), LicenseLevel(1)> _
    Public Shared Function GetLoopValues(rdtype As String, env As FMRuntimeEnv) As FMValue
        Try
            Dim rv As Object = Nothing
            env.ExternalFuncRequest("GetLoopValues", New Object() {rdtype}, rv)
            Return rv
        Catch ex As Exception
            Throw New GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException(GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException.ExceptionId.SafeInternalError, ex)
        End Try
    End Function

    ''' <summary> Returns the full filename from a file reference relative to model action </summary>
    <Description("Returns the full filename from a file reference relative to model action"), Category("Models"), LicenseLevel(1)> _
    Public Shared Function GetResourceFile(fileref As String, env As FMRuntimeEnv) As String
        Try
            Dim rv As Object = Nothing
            env.ExternalFuncRequest("GetResourceFile", New Object() {fileref}, rv)
            Return rv
        Catch ex As Exception
            Throw New GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException(GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException.ExceptionId.SafeInternalError, ex)
        End Try
    End Function

    ''' <summary> Returns true if the current execution is invoked from a SubConfig Call </summary>
    <Description("Returns true if the current execution is invoked from a SubConfig Call"), Category("Models"), LicenseLevel(1)> _
    Public Shared Function IsSubConfig(env As FMRuntimeEnv) As Boolean
        Try
            Dim rv As Object = Nothing
            env.ExternalFuncRequest("IsSubConfig", New Object() {}, rv)
            ' A Nothing result converts to False.
            Return rv
        Catch ex As Exception
            Throw New GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException(GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException.ExceptionId.SafeInternalError, ex)
        End Try
    End Function

    ''' <summary> Search assembly for specific model using a moniker name </summary>
    <Description("Search assembly for specific model using a moniker name"), Category("Models"), FMValueReturnType("ModelType"), LicenseLevel(1)> _
    Public Shared Function GetModel(name As String, Optional filter As String = "", Optional env As FMRuntimeEnv = Nothing) As FMValue
        Try
            Dim rv As Object = Nothing
            ' The filter defaults to an empty string and is always sent, so the host receives
            ' two arguments.
            env.ExternalFuncRequest("GetModel", New Object() {name, filter}, rv)
            Return rv
        Catch ex As Exception
            Throw New GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException(GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException.ExceptionId.SafeInternalError, ex)
        End Try
    End Function

    ''' <summary> Search assembly for models from main assembly using a list of moniker name having comma or crlf as separator</summary>
    <Description("Search assembly for models from main assembly using a list of moniker name having comma or crlf as separator"), Category("Models"), FMValueReturnType("ModelType[]"), LicenseLevel(1)> _
    Public Shared Function GetModels(names As String, Optional filter As String = "", Optional env As FMRuntimeEnv = Nothing) As FMValue
        Try
            Dim rv As Object = Nothing
            ' The whole list goes to the host as one string, with its comma or CRLF separators
            ' left in place.
            env.ExternalFuncRequest("GetModels", New Object() {names, filter}, rv)
            Return rv
        Catch ex As Exception
            Throw New GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException(GardeFen.VisualBasic.Utility.VBNetUtility.RDExecException.ExceptionId.SafeInternalError, ex)
        End Try
    End Function

#End Region
#End Region
#Region "--- Math functions ---"
    ''' <summary> Returns the absolute value of a specified number </summary>
    <Description("Returns the absolute value of a specified number"), Category("Math/General"), LicenseLevel(1)> _
    Public Shared Function [Abs](value As Double) As Double
        Return [Math].Abs(value)
    End Function
    ''' <summary> Returns the integer part of a specified number </summary>
    <Description("Returns the integer part of a specified number"), Category("Math/General"), LicenseLevel(1)> _
    Public Shared Function [Int](value As Double) As Integer
        ' Fix truncates toward zero, so Int(-2.7) is -2, not -3. Values outside the Integer
        ' range throw OverflowException.
        Return CType(Fix(value), Integer)
    End Function
    ''' <summary> Returns the rounded nearest integer part of a specified number, use AwayFromZero to control rounding </summary>
    <Description("Returns the rounded nearest integer part of a specified number, use AwayFromZero to control rounding"), Category("Math/General"), LicenseLevel(2)> _
    Public Shared Function [IntRound](value As Double, Optional AwayFromZero As Boolean = False) As Integer
        If AwayFromZero Then
            ' Here halves move away from zero, so 2.5 gives 3 and -2.5 gives -3. The value is
            ' already whole before CType, so the conversion only checks the Integer range.
            Return CType([Math].Round(value, 0, MidpointRounding.AwayFromZero), Integer)
        Else
            ' CType to Integer rounds halves to the even neighbour, so IntRound(2.5) is 2 and
            ' IntRound(3.5) is 4. Values beyond the Integer range throw OverflowException.
            Return CType(value, Integer)
        End If
    End Function
    ''' <summary> Returns the fractional part of a specified number </summary>
    <Description("Returns the fractional part of a specified number"), Category("Math/General"), LicenseLevel(2)> _
    Public Shared Function [Fract](value As Double) As Double
        ' Subtracting the truncated part keeps the sign, so Fract(-2.25) is -0.25. Rounding to
        ' 12 places strips binary residue: 1.1 - 1 is 0.10000000000000009 before rounding and
        ' 0.1 after.
        Return [Math].Round(value - Fix(value), 12)
    End Function
    ''' <summary> Returns the division reminder after dividing val1 by val2 </summary>
    <Description("Returns the division reminder after dividing val1 by val2"), Category("Math/General"), LicenseLevel(1)> _
    Public Shared Function [Mod](val1 As Double, val2 As Double) As Double
        ' The remainder takes the sign of val1, so Mod(-7, 3) is -1 and Mod(7.5, 2) is 1.5. A
        ' val2 of 0 returns NaN rather than throwing.
        Return val1 Mod val2
    End Function

    ''' <summary> Returns the smallest whole number greater than or equal to the specified number </summary>
    <Description("Returns the smallest whole number greater than or equal to the specified number"), Category("Math/General"), LicenseLevel(2)> _
    Public Shared Function [Ceiling](value As Double) As Double
        Return [Math].Ceiling(value)
    End Function
    ''' <summary> Returns e raised to the specified power </summary>
    <Description("Returns e raised to the specified power"), Category("Math/General"), LicenseLevel(1)> _
    Public Shared Function [Exp](value As Double) As Double
        Return [Math].Exp(value)
    End Function
    ''' <summary> Returns the largest whole number less than or equal to the specified number </summary>
    <Description("Returns the largest whole number less than or equal to the specified number"), Category("Math/General"), LicenseLevel(2)> _
    Public Shared Function [Floor](value As Double) As Double
        Return [Math].Floor(value)
    End Function
    ''' <summary> Returns the logarithm e-based of a specified number </summary>
    <Description("Returns the logarithm e-based of a specified number"), Category("Math/General"), LicenseLevel(1)> _
    Public Shared Function [Log](value As Double) As Double
        ' An input of 0 gives negative infinity and a negative input gives NaN.
        Return [Math].Log(value)
    End Function
    ''' <summary> Returns the base 10 logarithm of a specified number </summary>
    <Description("Returns the base 10 logarithm of a specified number"), Category("Math/General"), LicenseLevel(1)> _
    Public Shared Function [Log10](value As Double) As Double
        ' An input of 0 gives negative infinity and a negative input gives NaN.
        Return [Math].Log10(value)
    End Function
    ''' <summary> Returns a specified number raised to the specified power </summary>
    <Description("Returns a specified number raised to the specified power"), Category("Math/General"), LicenseLevel(1)> _
    Public Shared Function [Pow](x As Double, y As Double) As Double
        Return [Math].Pow(x, y)
    End Function
    ''' <summary> Returns the number rounded to the specified number of digits, use AwayFromZero to control rounding </summary>
    <Description("Returns the number rounded to the specified number of digits, use AwayFromZero to control rounding"), Category("Math/General"), LicenseLevel(2)> _
    Public Shared Function [Round](value As Double, numdigits As Integer, Optional AwayFromZero As Boolean = False) As Double
        If AwayFromZero Then
            Return [Math].Round(value, numdigits, MidpointRounding.AwayFromZero)
        Else
            ' Math.Round rounds halves to even by default, so Round(2.5, 0) is 2. A numdigits
            ' outside 0 to 15 throws ArgumentOutOfRangeException.
            Return [Math].Round(value, numdigits)
        End If
    End Function
    ''' <summary> Returns the number rounded to the most close multiply of a specified number </summary>
    <Description("Returns the number rounded to the most close multiply of a specified number"), Category("Math/General"), LicenseLevel(2)> _
    Public Shared Function [RoundToMultiple](number As Double, multiple As Double) As Double
        ' A multiple of 0 makes the quotient infinite or NaN, and the result is NaN.
        Dim val As Double = number / multiple
        ' The default rounding sends halves to the even multiple. RoundToMultiple(7.5, 5)
        ' divides to 1.5 and returns 10, and RoundToMultiple(12.5, 5) divides to 2.5 and also
        ' returns 10.
        val = [Round](val, 0)
        Return val * multiple
    End Function
    ''' <summary> Returns the number rounded to the lower close multiply of a specified number </summary>
    <Description("Returns the number rounded to the lower close multiply of a specified number"), Category("Math/General"), LicenseLevel(2)> _
    Public Shared Function [RoundToMultDn](number As Double, multiple As Double) As Double
        Dim val As Double = [RoundToMultiple](number, multiple)
        ' Nearest rounding can land on the multiple above the number, and only that case needs
        ' correcting.
        If val > number Then
            ' Rounding again from half a step lower lands on the multiple below. For example,
            ' 8 with multiple 5 first rounds to 10, then 5.5 / 5 = 1.1 rounds to 1, giving 5.
            val = [RoundToMultiple](number - (multiple / 2.0R), multiple)
        End If
        Return val
    End Function
    ''' <summary> Returns the number rounded to the upper close multiply of a specified number </summary>
    <Description("Returns the number rounded to the upper close multiply of a specified number"), Category("Math/General"), LicenseLevel(2)> _
    Public Shared Function [RoundToMultUp](number As Double, multiple As Double) As Double
        Dim val As Double = [RoundToMultiple](number, multiple)
        ' Nearest rounding can land on the multiple below the number, and only that case needs
        ' correcting.
        If val < number Then
            ' Rounding again from half a step higher lands on the multiple above. For example,
            ' 6 with multiple 5 first rounds to 5, then 8.5 / 5 = 1.7 rounds to 2, giving 10.
            val = [RoundToMultiple](number + (multiple / 2.0R), multiple)
        End If
        Return val
    End Function
    ''' <summary> Returns a value indicating the sign of a number </summary>
    <Description("Returns a value indicating the sign of a number"), Category("Math/General"), LicenseLevel(1)> _
    Public Shared Function [Sign](value As Double) As Integer
        ' Math.Sign throws ArithmeticException for NaN instead of returning a sign.
        Return [Math].Sign(value)
    End Function
    ''' <summary> Returns the square root of a specified number </summary>
    <Description("Returns the square root of a specified number"), Category("Math/General"), LicenseLevel(1)> _
    Public Shared Function [Sqrt](value As Double) As Double
        ' A negative input gives NaN.
        Return [Math].Sqrt(value)
    End Function

    ''' <summary> Returns the smaller of two numbers </summary>
    <Description("Returns the smaller of two numbers"), Category("Math/Special"), LicenseLevel(1)> _
    Public Shared Function [Min2](val1 As Double, val2 As Double) As Double
        Return [Math].Min(val1, val2)
    End Function
    ''' <summary> Returns the smaller of a sequence of numbers </summary>
    <Description("Returns the smaller of a sequence of numbers"), Category("Math/Special"), LicenseLevel(2)> _
    Public Shared Function [Min](ParamArray values As Double()) As Double
        ' At least one value is required, and an empty call throws IndexOutOfRangeException.
        ' Comparisons with NaN are always false, so a NaN in the first position is returned
        ' and a NaN later on is ignored.
        Dim min1 As Double = values(0)
        For Each v As Double In values
            If v < min1 Then min1 = v
        Next
        Return min1
    End Function
    ''' <summary> Returns the larger of two numbers </summary>
    <Description("Returns the larger of two numbers"), Category("Math/Special"), LicenseLevel(1)> _
    Public Shared Function [Max2](val1 As Double, val2 As Double) As Double
        Return [Math].Max(val1, val2)
    End Function
    ''' <summary> Returns the larger of a sequence of numbers </summary>
    <Description("Returns the larger of a sequence of numbers"), Category("Math/Special"), LicenseLevel(2)> _
    Public Shared Function [Max](ParamArray values As Double()) As Double
        ' At least one value is required, and an empty call throws IndexOutOfRangeException. A
        ' NaN in the first position is returned and a NaN later on is ignored.
        Dim max1 As Double = values(0)
        For Each v As Double In values
            If v > max1 Then max1 = v
        Next
        Return max1
    End Function
    ''' <summary> Returns the average value of a sequence of numbers </summary>
    <Description("Returns the average value of a sequence of numbers"), Category("Math/Special"), LicenseLevel(2)> _
    Public Shared Function [Avg](ParamArray values As Double()) As Double
        ' The count is held as a Double so the division is floating point. With no values the
        ' result is 0 / 0, which is NaN.
        Dim szv As Double = values.Length
        Dim acc As Double = 0.0R
        For Each v As Double In values
            acc += v
        Next
        acc /= szv
        Return acc
    End Function
    ''' <summary> Returns a linear interpolation using a parameter in [0..1] range  </summary>
    <Description("Returns a linear interpolation using a parameter in [0..1] range"), Category("Math/Special"), LicenseLevel(2)> _
    Public Shared Function [Linear](val1 As Double, val2 As Double, Alpha As Double) As Double
        ' Alpha is clamped so the result never leaves the span between val1 and val2.
        ' Linear(10, 20, 0.25) is 20 * 0.25 + 10 * 0.75 = 12.5, and an Alpha of 1.5 gives 20.
        If Alpha > 1.0R Then Alpha = 1.0R
        If Alpha < 0.0R Then Alpha = 0.0R
        Return val2 * Alpha + val1 * (1.0R - Alpha)
    End Function

    ''' <summary> Returns the angle whose cosine is the specified number </summary>
    <Description("Returns the angle whose cosine is the specified number"), Category("Math/Trigonometric"), LicenseLevel(2)> _
    Public Shared Function [Acos](value As Double) As Double
        ' Inputs outside -1 to 1 give NaN, which the rounding leaves unchanged.
        Return [Math].Round([Math].Acos(value), MAX_DIGITS)
    End Function
    ''' <summary> Returns the angle whose sine is the specified number </summary>
    <Description("Returns the angle whose sine is the specified number"), Category("Math/Trigonometric"), LicenseLevel(2)> _
    Public Shared Function [Asin](value As Double) As Double
        ' Inputs outside -1 to 1 give NaN, which the rounding leaves unchanged.
        Return [Math].Round([Math].Asin(value), MAX_DIGITS)
    End Function
    ''' <summary> Returns the angle whose tangent is the specified number </summary>
    <Description("Returns the angle whose tangent is the specified number"), Category("Math/Trigonometric"), LicenseLevel(2)> _
    Public Shared Function [Atan](value As Double) As Double
        Return [Math].Round([Math].Atan(value), MAX_DIGITS)
    End Function
    ''' <summary> Returns the angle as 4-quadrant atan in range -PI;+PI </summary>
    <Description("Returns the angle as 4-quadrant atan in range -PI;+PI"), Category("Math/Trigonometric"), LicenseLevel(2)> _
    Public Shared Function [Atan2](x As Double, y As Double) As Double
        ' The arguments are taken as (x, y) and handed to Math.Atan2 as (y, x), so callers
        ' pass the horizontal component first. Atan2(0, 1) gives PI / 2, rounded to
        ' 1.5707963268.
        Return [Math].Round([Math].Atan2(y, x), MAX_DIGITS)
    End Function
    ''' <summary> Returns the cosine of the specified angle </summary>
    <Description("Returns the cosine of the specified angle"), Category("Math/Trigonometric"), LicenseLevel(1)> _
    Public Shared Function [Cos](value As Double) As Double
        Return [Math].Round([Math].Cos(value), MAX_DIGITS)
    End Function
    ''' <summary> Returns the hyperbolic cosine of the specified angle </summary>
    <Description("Returns the hyperbolic cosine of the specified angle"), Category("Math/Trigonometric"), LicenseLevel(2)> _
    Public Shared Function [Cosh](value As Double) As Double
        Return [Math].Round([Math].Cosh(value), MAX_DIGITS)
    End Function
    ''' <summary> Returns the sine of the specified angle </summary>
    <Description("Returns the sine of the specified angle"), Category("Math/Trigonometric"), LicenseLevel(1)> _
    Public Shared Function [Sin](value As Double) As Double
        ' Rounding turns the residue of Sin(PI), about 1.2E-16, into 0.
        Return [Math].Round([Math].Sin(value), MAX_DIGITS)
    End Function
#End Region

End Class
