' Supplies the expression language with static vector, matrix and rectangle helpers that work on
' plain Double arrays: vectors are Double(), matrices are jagged Double()() indexed row then
' column, and rectangles are four-element arrays. The vector functions build on VectorLen and
' PointDistance3D. The positioning functions build 3x3 rotation matrices (Mx3RotX/Y/Z,
' Mx3RotByAxis), chain them with MxMultiply and embed them with an origin row into 4x4 matrices
' through Mx3ToMx4. Those 4x4 matrices follow a row-vector layout: rotation in the top-left 3x3
' block, origin in row 3, last column (0,0,0,1), so points are transformed with VecMatrixMultiply.
' No state is kept between calls, but VectorUnit, VectorMult, PointDistance and the Mx4Replace
' helpers overwrite the arrays they receive.
Option Compare Text

Imports System.ComponentModel
Imports GardeFen.Configurator.RDAppContext

Partial Public Class RDBasicFunctions

    <Description("Returns the hyperbolic sine of the specified angle")>
    <Category("Math/Trigonometric")>
    <LicenseLevel(2)>
    Public Shared Function Sinh(ByVal value As Double) As Double
        ' The result is rounded to MAX_DIGITS fractional digits, so very small values collapse to
        ' 0 and results match the other rounded trig functions of the class.
        Return Math.Round(Math.Sinh(value), MAX_DIGITS)
    End Function

    <Description("Returns the tangent of the specified angle")>
    <Category("Math/Trigonometric")>
    <LicenseLevel(1)>
    Public Shared Function Tan(ByVal value As Double) As Double
        ' Near odd multiples of pi/2 the raw tangent becomes huge, and rounding leaves such values
        ' unchanged; only the fractional digits are cut.
        Return Math.Round(Math.Tan(value), MAX_DIGITS)
    End Function

    <Description("Returns the hyperbolic tangent of the specified angle")>
    <Category("Math/Trigonometric")>
    <LicenseLevel(2)>
    Public Shared Function Tanh(ByVal value As Double) As Double
        Return Math.Round(Math.Tanh(value), MAX_DIGITS)
    End Function

    <Description("Returns the vector length as distance of point (X,Y,[Z]) from origin")>
    <Category("Math/Vector")>
    <LicenseLevel(3)>
    Public Shared Function VectorLen(ByVal vec() As Double) As Double
        ' A one-element or empty vector is rejected, so the loop below always sums at least two
        ' squares.
        If vec.Length < 2 Then Throw New Exception("Vector must have at least 2 components")
        ' LBound/UBound are used instead of 0 and Length-1, so every element counts whatever the
        ' bounds are, e.g. (3,4) gives sqrt(9+16)=5.
        Dim len As Double, i1 As Integer = LBound(vec), i2 As Integer = UBound(vec)
        For i As Integer = i1 To i2
            len += vec(i) * vec(i)
        Next
        Return Math.Sqrt(len)
    End Function

    <Description("Returns the normalized unit vector with length=1 from generic vector (X,Y,[W])")>
    <Category("Math/Vector")>
    <LicenseLevel(3)>
    Public Shared Function VectorUnit(ByVal vec() As Double) As Double()
        ' The array is divided in place and returned, so the caller's vector itself becomes the
        ' unit vector; a zero vector gives len=0 and every component becomes NaN under Double
        ' division.
        Dim len As Double = VectorLen(vec), i1 As Integer = LBound(vec), i2 As Integer = UBound(vec)
        For i As Integer = i1 To i2
            vec(i) = vec(i) / len
        Next : Return vec
    End Function

    <Description("*Returns the vector length as distance of point (X,Y) from origin")>
    <Category("Math/Vector")>
    <LicenseLevel(3)>
    Public Shared Function VectorLen2D(ByVal x As Double, ByVal y As Double) As Double
        ' Same result as VectorLen for two components, but with no length check, e.g. (3,4) gives
        ' 5.
        Return Math.Sqrt(x * x + y * y)
    End Function

    <Description("*Returns the vector length as distance of point (X,Y,Z) from origin")>
    <Category("Math/Vector")>
    <LicenseLevel(3)>
    Public Shared Function VectorLen3D(ByVal x As Double, ByVal y As Double, ByVal z As Double) As Double
        ' Pa stays all zeros, so the distance from Pa to Pb is the length of (x,y,z), e.g. (1,2,2)
        ' gives 3.
        Dim Pa(2) As Double, Pb(2) As Double
        Pb(0) = x : Pb(1) = y : Pb(2) = z
        Return PointDistance3D(Pa, Pb)
    End Function

    <Description("Returns the vector angle (theta) in radiant given (X,Y) point from origin")>
    <Category("Math/Vector")>
    <LicenseLevel(3)>
    Public Shared Function VectorTheta2D(ByVal x As Double, ByVal y As Double) As Double
        ' A zero x is nudged to Double.Epsilon, so y/x becomes a huge signed value and Atan
        ' returns about +pi/2 or -pi/2 instead of dividing by zero; with x=0 and y=0 the result is
        ' 0. Results always lie in (-pi/2, pi/2).
        If x = 0 Then x += Double.Epsilon
        Return Math.Atan(y / x)
    End Function

    <Description("Returns the rotated vector by angle (theta) in degree given (X,Y) point from origin")>
    <Category("Math/Vector")>
    <LicenseLevel(3)>
    Public Shared Function VectorRotate2D(ByVal x As Double, ByVal y As Double, ByVal Theta As Double) As Double()
        ' Theta is in degrees and converted once; for (1,0) and 90 degrees the result is about
        ' (0,1), with rounding noise near zero in res(0).
        Dim res(1) As Double, d As Double = DegToRad(Theta)
        res(0) = x * Cos(d) - y * Sin(d)
        res(1) = y * Cos(d) + x * Sin(d)
        Return res
    End Function

    <Description("*Returns the vector length in 3D space as distance between 2 points (X,Y,Z)")>
    <Category("Math/Vector")>
    <LicenseLevel(3)>
    Public Shared Function PointDistance3D(ByVal P1() As Double, ByVal P2() As Double) As Double
        ' Only indices 0..2 are read, so both arrays need at least three elements and any extra
        ' ones are ignored.
        Dim dx As Double = P2(0) - P1(0), dy As Double = P2(1) - P1(1), dz As Double = P2(2) - P1(2)
        Return Math.Sqrt(dx * dx + dy * dy + dz * dz)
    End Function

    <Description("Returns the vector length as distance between 2 points (X,Y,[Z])")>
    <Category("Math/Vector")>
    <LicenseLevel(3)>
    Public Shared Function PointDistance(ByVal P1() As Double, ByVal P2() As Double) As Double
        ' P1 is overwritten with P2-P1 in place, and P2 must have at least as many elements as P1.
        ' Because VectorLen then measures the difference, points with fewer than two components
        ' throw.
        Dim i1 As Integer = LBound(P1), i2 As Integer = UBound(P1)
        For i As Integer = i1 To i2 : P1(i) = P2(i) - P1(i) : Next
        Return VectorLen(P1)
    End Function

    <Description("Returns the cosdir components given 2 points (X,Y,Z)")>
    <Category("Math/Vector")>
    <LicenseLevel(3)>
    Public Shared Function CosDirByPoints3D(ByVal P1() As Double, ByVal P2() As Double) As Double()
        ' Each component is the coordinate difference divided by the distance, so the result has
        ' length 1, e.g. (0,0,0)->(0,3,4) gives (0,0.6,0.8); coincident points give 0/0, which is
        ' NaN in every component.
        Dim res(2) As Double, dist As Double = PointDistance3D(P1, P2)
        res(0) = (P2(0) - P1(0)) / dist
        res(1) = (P2(1) - P1(1)) / dist
        res(2) = (P2(2) - P1(2)) / dist
        Return res
    End Function

    <Description("Returns a 2D point in cartesian coordinates from polar coordinates with angle in rad")>
    <Category("Math/Vector")>
    <LicenseLevel(3)>
    Public Shared Function PolarToCart2D(ByVal R As Double, ByVal Alfa As Double) As Double()
        Dim res(1) As Double
        ' Alfa is taken in radians, unlike VectorRotate2D; R=2, Alfa=pi/2 gives about (0,2).
        res(0) = R * Cos(Alfa)
        res(1) = R * Sin(Alfa)
        Return res
    End Function

    <Description("*Returns a 2D point in cartesian coordinates from polar coordinates")>
    <Category("Math/Vector")>
    <LicenseLevel(3)>
    Public Shared Function Vec2DToVec3D(ByVal P1() As Double, ByVal ZCoord As Double) As Double()
        Dim res(2) As Double
        ' Only P1(0) and P1(1) are copied; ZCoord becomes the third component of a new array, so
        ' P1 is left unchanged.
        res(0) = P1(0) : res(1) = P1(1) : res(2) = ZCoord
        Return res
    End Function

    <Description("Returns the vector sum of 2 point (X,Y) or (X,Y,Z)")>
    <Category("Math/Vector")>
    <LicenseLevel(3)>
    Public Shared Function VectorAdd(ByVal V1() As Double, ByVal V2() As Double) As Double()
        ' The length comes from V1 alone, so V2 must be at least as long. The sum goes into a new
        ' array and both inputs stay untouched.
        Dim len As Integer = V1.Length, i As Integer, sum(len - 1) As Double
        For i = 0 To len - 1 : sum(i) = V1(i) + V2(i) : Next
        Return sum
    End Function

    <Description("Returns the vector subtract of 2 point (X,Y) or (X,Y,Z)")>
    <Category("Math/Vector")>
    <LicenseLevel(3)>
    Public Shared Function VectorSub(ByVal V1() As Double, ByVal V2() As Double) As Double()
        ' As in VectorAdd, V1 sets the length and the result is a new array, e.g. (5,5)-(1,2)
        ' gives (4,3).
        Dim len As Integer = V1.Length, i As Integer, sub_(len - 1) As Double
        For i = 0 To len - 1 : sub_(i) = V1(i) - V2(i) : Next
        Return sub_
    End Function

    <Description("Returns the vector (X,Y,[Z]) multiplicated by a scalar value")>
    <Category("Math/Vector")>
    <LicenseLevel(3)>
    Public Shared Function VectorMult(ByVal vec() As Double, ByVal value As Double) As Double()
        ' Unlike VectorAdd/VectorSub, the input array is scaled in place and that same array is
        ' returned.
        Dim i1 As Integer = LBound(vec), i2 As Integer = UBound(vec)
        For i As Integer = i1 To i2 : vec(i) = vec(i) * value : Next
        Return vec
    End Function

    <Description("Returns the vector dot product (X,Y,[Z]) . (X,Y,[Z]) = |V1||V2|Cos(theta)")>
    <Category("Math/Vector")>
    <LicenseLevel(3)>
    Public Shared Function VectorDotProd(ByVal V1() As Double, ByVal V2() As Double) As Double
        ' Sum of pairwise products over V1's bounds, e.g. (1,2,3).(4,5,6)=4+10+18=32; V2 must
        ' cover the same indices.
        Dim len As Double
        Dim i1 As Integer = LBound(V1), i2 As Integer = UBound(V1)
        For i As Integer = i1 To i2
            len += V1(i) * V2(i)
        Next
        Return len
    End Function

    <Description("Returns the vector cross product (X,Y,[Z]) x (X,Y,[Z]) = V1 _|_ V2")>
    <Category("Math/Vector")>
    <LicenseLevel(3)>
    Public Shared Function VectorCrossProd(ByVal V1() As Double, ByVal V2() As Double) As Double()
        ' Uses the standard component formula, e.g. (1,0,0) x (0,1,0) gives (0,0,1); swapping the
        ' operands flips the sign.
        If V1.Length <> 3 Or V2.Length <> 3 Then Throw New Exception("Vector cross product is defined only between 3D space vectors with 3 coordinate components")
        Dim cross(2) As Double
        cross(0) = V1(1) * V2(2) - V1(2) * V2(1)
        cross(1) = V1(2) * V2(0) - V1(0) * V2(2)
        cross(2) = V1(0) * V2(1) - V1(1) * V2(0)
        Return cross
    End Function

    <Description("Shuffle vector coordinates using a permutation string ('xyz'-->'yzx')")>
    <Category("Math/Vector")>
    <LicenseLevel(3)>
    Public Shared Function ShuffleVector(ByVal P() As Double, ByVal xyz As String) As Double()
        Dim i As Integer, Pres(2) As Double, coord As String
        ' Lower-casing lets 'XYZ' and 'xyz' behave the same. P(2) is read only when 'z' appears,
        ' so 'xy0' works with a 2D point.
        coord = xyz.ToLowerInvariant
        If coord.Length <> 3 Then Throw New Exception("permutation string must have 3 characters")
        ' Output slot i takes the component named by character i, e.g. P=(1,2,3) with 'yzx' gives
        ' (2,3,1), and 'xy0' gives (1,2,0).
        For i = 0 To 2
            Select Case coord.Chars(i).ToString
                Case "x" : Pres(i) = P(0)
                Case "y" : Pres(i) = P(1)
                Case "z" : Pres(i) = P(2)
                Case "0" : Pres(i) = 0
                Case Else : Throw New Exception("permutation string must contain 'x' 'y' 'z' '0' characters only")
            End Select
        Next : Return Pres
    End Function

    <Description("Returns a circular angle pattern in degree for N subdivisions (with initial offset)")>
    <Category("Math/Vector")>
    <LicenseLevel(3)>
    Public Shared Function AnglePatternDeg(ByVal N As Double, ByVal OffsDeg As Double) As Double()
        ' The step is 360/N over the span from OffsDeg to OffsDeg+360, e.g. N=4, offset 0 gives
        ' step 90. N is a Double, so N=0 makes the step Infinity instead of raising a divide
        ' error.
        Return RemoveLastDbl(DecimalRange(0 + OffsDeg, 360.0# + OffsDeg, 360.0# / N))
    End Function

    <Description("Returns a circular angle pattern in radiant for N subdivisions (with initial offset)")>
    <Category("Math/Vector")>
    <LicenseLevel(3)>
    Public Shared Function AnglePatternRad(ByVal N As Double, ByVal OffsRad As Double) As Double()
        ' Same pattern as AnglePatternDeg with a full turn of 2*pi radians; N=6 gives a step of
        ' pi/3.
        Return RemoveLastDbl(DecimalRange(0 + OffsRad, 2 * Math.PI + OffsRad, 2 * Math.PI / N))
    End Function

    <Description("Create a new matrix filled with zeroes")>
    <Category("Math/Matrix")>
    <LicenseLevel(3)>
    Public Shared Function EmptyMatrix(Optional ByVal MxSize As Integer = 4) As Double()()
        ' Default size 4 matches the 4x4 positioning matrices built further down.
        Return EmptyTableDbl(MxSize, MxSize)
    End Function

    <Description("Create a new identity matrix")>
    <Category("Math/Matrix")>
    <LicenseLevel(3)>
    Public Shared Function EyeMatrix(Optional ByVal MxSize As Integer = 4) As Double()()
        Dim Mx As Double()() = EmptyTableDbl(MxSize, MxSize), i As Integer
        ' GetLength(0) on a jagged array is the row count, so each row i gets a 1 on its diagonal
        ' entry.
        For i = 0 To Mx.GetLength(0) - 1 : Mx(i)(i) = 1 : Next
        Return Mx
    End Function

    <Description("Generate an absolute positioning matrix for place part action (mm/deg)")>
    <Category("Math/Matrix")>
    <LicenseLevel(3)>
    Public Shared Function PosMatrixAbs(ByVal origX As Double, ByVal origY As Double, ByVal origZ As Double,
                                        ByVal angX As Double, ByVal angY As Double, ByVal angZ As Double) As Double()()
        ' The three origin values are packed into a vector, and the angles go through PosMatrix's
        ' ParamArray in X, Y, Z order.
        Return PosMatrix(New Double() {origX, origY, origZ}, angX, angY, angZ)
    End Function

    <Description("Generate a positioning matrix with origin vector and optional angles for place part action (mm/deg)")>
    <Category("Math/Matrix")>
    <LicenseLevel(3)>
    Public Shared Function PosMatrix(ByVal originXYZ() As Double, ByVal ParamArray anglesXYZ() As Double) As Double()()
        ' Missing angles default to 0 and angles beyond the third are ignored, so
        ' PosMatrix(origin) alone yields a pure translation.
        If originXYZ.Length <> 3 Then Throw New Exception("PosMatrix requires a 3D vector (X,Y,Z) for origin")
        Dim xang As Double = 0 : If anglesXYZ.Length > 0 Then xang = anglesXYZ(0)
        Dim yang As Double = 0 : If anglesXYZ.Length > 1 Then yang = anglesXYZ(1)
        Dim zang As Double = 0 : If anglesXYZ.Length > 2 Then zang = anglesXYZ(2)
        Return Mx4AbsolutePos(originXYZ, xang, yang, zang)
    End Function

    <Description("Multiply 2 square matrix")>
    <Category("Math/Matrix")>
    <LicenseLevel(3)>
    Public Shared Function MxMultiply(ByVal Mx1 As Double()(), ByVal Mx2 As Double()()) As Double()()
        ' Only the row counts are compared; both matrices are assumed square with rows as long as
        ' the row count.
        Dim len As Integer = Mx1.GetLength(0)
        If Mx2.GetLength(0) <> len Then Throw New Exception("Cannot multiply matrix of different size")
        Dim Mx As Double()() = EmptyTableDbl(len, len), i1 As Integer, i2 As Integer, i3 As Integer, temp As Double
        For i1 = 0 To len - 1
            For i2 = 0 To len - 1
                ' Standard row-by-column product: entry (i1,i2) is row i1 of Mx1 dotted with
                ' column i2 of Mx2. The order matters, so MxMultiply(A,B) generally differs from
                ' MxMultiply(B,A).
                temp = 0 : For i3 = 0 To len - 1 : temp += Mx1(i1)(i3) * Mx2(i3)(i2) : Next
                Mx(i1)(i2) = temp
            Next
        Next : Return Mx
    End Function

    <Description("Transform a vector pre-multiplying with a matrix V'=M*V")>
    <Category("Math/Matrix")>
    <LicenseLevel(3)>
    Public Shared Function MatrixVecMultiply(ByVal matrix As Double()(), ByVal vec() As Double) As Double()
        ' Only the matrix row count is checked against the vector length; rows are assumed to have
        ' the same length.
        Dim len As Integer = matrix.GetLength(0), len2 As Integer = vec.Length
        If len <> len2 Then Throw New Exception("Vector and Matrix must be of the same size")
        Dim Vres As Double() = EmptyListDbl(len2), i1 As Integer, i2 As Integer, temp As Double
        For i2 = 0 To len2 - 1
            temp = 0
            For i1 = 0 To len2 - 1
                ' The vector is treated as a column: Vres(i2) is row i2 of the matrix dotted with
                ' vec. This is the transpose of what VecMatrixMultiply computes.
                temp += vec(i1) * matrix(i2)(i1)
            Next
            Vres(i2) = temp
        Next
        Return Vres
    End Function

    <Description("Transform a vector post-multiplying with a matrix V'=V*M")>
    <Category("Math/Matrix")>
    <LicenseLevel(3)>
    Public Shared Function VecMatrixMultiply(ByVal vec() As Double, ByVal matrix As Double()()) As Double()
        ' Row-vector counterpart of MatrixVecMultiply, and the one that fits the 4x4 layout used
        ' here, where the origin sits in row 3.
        Dim len As Integer = matrix.GetLength(0), len2 As Integer = vec.Length
        If len <> len2 Then Throw New Exception("Vector and Matrix must be of the same size")
        Dim Vres As Double() = EmptyListDbl(len2), i1 As Integer, i2 As Integer, temp As Double
        For i2 = 0 To len2 - 1
            temp = 0
            For i1 = 0 To len2 - 1
                ' Vres(i2) is vec dotted with column i2. With a 4x4 positioning matrix whose
                ' rotation is identity and origin is (10,0,0), the point (1,2,3,1) becomes
                ' (11,2,3,1).
                temp += vec(i1) * matrix(i1)(i2)
            Next
            Vres(i2) = temp
        Next
        Return Vres
    End Function

    <Description("Vectorize into double[] from component x,y,z")>
    <Category("Math/Matrix")>
    <LicenseLevel(3)>
    Public Shared Function Vectorize(ByVal x As Double, ByVal y As Double, Optional ByVal z As Double = Double.NaN) As Double()
        ' NaN serves as the "no z" marker, so passing NaN explicitly for z also yields a 2D
        ' vector.
        If Double.IsNaN(z) Then Return New Double() {x, y} Else Return New Double() {x, y, z}
    End Function

    <Description("Calculate the determinant of matrix")>
    <Category("Math/Matrix")>
    <LicenseLevel(3)>
    Public Shared Function Determinant(ByVal matrix As Double()()) As Double
        Dim i As Integer, len1 As Integer, len2 As Integer, res As Double, mResult1 As Double()(), mResult2 As Double()()
        ' The column count comes from the first row only; other rows are assumed to have the same
        ' length.
        len1 = matrix.GetLength(0) : len2 = matrix(0).GetLength(0)
        If len1 <> len2 Then Throw New Exception("matrix is not square type")
        Select Case len1
            Case 0 : Return 0
            Case 1 : Return matrix(0)(0)
            ' 2x2 closed form ad-bc, which also ends the recursion for larger matrices.
            Case 2 : Return matrix(0)(0) * matrix(1)(1) - matrix(0)(1) * matrix(1)(0)
            Case Else
                '***** Method based on minors (recursive way)
                mResult1 = RemoveRowFromMx(matrix, 0)
                For i = 0 To len2 - 1
                    Dim temp As Double = Math.Pow(-1, i)
                    mResult2 = RemoveColFromMx(mResult1, i)
                    ' Signs alternate +,-,+ along the row. For [[1,2,3],[0,1,4],[5,6,0]] this
                    ' gives 1*(-24) - 2*(-20) + 3*(-5) = 1. The cost grows factorially with size.
                    res += temp * matrix(0)(i) * Determinant(mResult2)
                Next
                Return res
        End Select
    End Function

    <Description("Transpose all elements of a square matrix")>
    <Category("Math/Matrix")>
    <LicenseLevel(3)>
    Public Shared Function Transpose(ByVal matrix As Double()()) As Double()()
        ' Rows and columns are swapped, so an r x c input is read as tempMx(col)(row) and gives a
        ' c x r result.
        Dim rowCount As Integer = matrix.GetLength(0), colCount As Integer = matrix(0).GetLength(0)
        Dim tempMx As Double()() = EmptyTableDbl(colCount, rowCount)
        For row As Integer = 0 To rowCount - 1
            For col As Integer = 0 To colCount - 1
                tempMx(col)(row) = matrix(row)(col)
            Next
        Next : Return tempMx
    End Function

    <Description("Calculate the inverse matrix A' of a square matrix")>
    <Category("Math/Matrix")>
    <LicenseLevel(3)>
    Public Shared Function Inverse(ByVal matrix As Double()()) As Double()()
        Dim len1 As Integer = matrix.GetLength(0), len2 As Integer = matrix(0).GetLength(0)
        If len1 <> len2 Then Throw New Exception("matrix is not square type")

        ' The determinant is computed once and reused as the divisor for every entry; an exactly
        ' zero value throws, while a near-zero one still divides.
        Dim Det As Double = Determinant(matrix)
        If Det = 0 Then Throw New Exception("determinant is zero")
        Dim ResMx As Double()() = EmptyTableDbl(len1, len2), r As Double, tempMx As Double()()
        For i = 0 To len1 - 1
            For ii = 0 To len2 - 1
                ' Each pass removes row i and column ii to get the minor for cofactor (i,ii).
                tempMx = RemoveRowFromMx(matrix, i) : tempMx = RemoveColFromMx(tempMx, ii)
                r = Pow(-1, i + ii) * Determinant(tempMx)
                ' The cofactor is stored at (ii,i), which transposes it into the adjugate. For
                ' [[a,b],[c,d]] the entry (1,0) is -c/Det, giving [[d,-b],[-c,a]]/Det.
                ResMx(ii)(i) = r / Det
            Next
        Next : Return ResMx
    End Function

#Region "*Matrix reshapers and transforms"
    <Description("*Extend a 3x3 matrix with a new row and add an identity column [0001]")>
    <Category("Math/Matrix")>
    Private Shared Function Mx3ToMx4(ByVal Matrix3 As Double()(), ByVal vec3() As Double) As Double()()
        ' Only the row count of the input is checked; vec3 may be longer than 3, but only its
        ' first three values are used.
        If Matrix3.GetLength(0) <> 3 Then Throw New Exception("Matrix should be 3x3")
        If vec3.Length < 3 Then Throw New Exception("Vector should have length=3")
        Dim NewMx As Double()() = EmptyTableDbl(4, 4), row As Integer, col As Integer
        ' Builds the row-vector layout: rows 0..2 copy the rotation and end with 0, row 3 holds
        ' vec3 as the origin and ends with 1. GetMx4OriginVec reads the origin back from this row.
        For row = 0 To 3
            For col = 0 To 3
                If col = 3 Then
                    If row = 3 Then NewMx(row)(col) = 1 Else NewMx(row)(col) = 0
                Else
                    If row = 3 Then
                        If col < 3 Then NewMx(row)(col) = vec3(col)
                    Else
                        NewMx(row)(col) = Matrix3(row)(col)
                    End If
                End If
            Next
        Next : Return NewMx
    End Function

    <Description("*Reduce a 4x4 matrix to 3x3 matrix removing last row and column")>
    <Category("Math/Matrix")>
    Private Shared Function Mx4ToMx3(ByVal Matrix4 As Double()()) As Double()()
        If Matrix4.GetLength(0) <> 4 Then Throw New Exception("Matrix should be 4x4")
        ' ReDim Preserve allocates a new outer array and new row arrays and copies into them. The
        ' caller's 4x4 matrix therefore keeps its shape, and RotateMx4ByAxis relies on this when
        ' it reads the origin from row 3 after this call.
        ReDim Preserve Matrix4(2)
        ReDim Preserve Matrix4(0)(2)
        ReDim Preserve Matrix4(1)(2)
        ReDim Preserve Matrix4(2)(2)
        Return Matrix4
    End Function

    <Description("*Replace origin vecton embedded into a 4x4 positioning matrix")>
    <Category("Math/Matrix")>
    Private Shared Function Mx4ReplaceOrigin(ByVal Matrix4 As Double()(), ByVal OrigVec() As Double) As Double()()
        If Matrix4.GetLength(0) <> 4 Then Throw New Exception("Matrix should be 4x4")
        If OrigVec.Length < 3 Then Throw New Exception("Origin vector should have length=3")
        ' Writes into the given matrix and returns that same reference, so the caller's matrix
        ' changes too.
        Matrix4(3)(0) = OrigVec(0)
        Matrix4(3)(1) = OrigVec(1)
        Matrix4(3)(2) = OrigVec(2)
        Return Matrix4
    End Function

    <Description("*Replace origin vecton embedded into a 4x4 positioning matrix")>
    <Category("Math/Matrix")>
    Private Shared Function Mx4ReplaceRotMx3(ByVal Matrix4 As Double()(), ByVal NewMx3 As Double()()) As Double()()
        If Matrix4.GetLength(0) <> 4 Then Throw New Exception("Matrix4 should be 4x4")
        If NewMx3.GetLength(0) <> 3 Then Throw New Exception("Matrix3 should be 3x3")
        ' Only the top-left 3x3 block is overwritten in place; the origin row and the last column
        ' stay as they were.
        For row As Integer = 0 To 2 : For col As Integer = 0 To 2
                Matrix4(row)(col) = NewMx3(row)(col)
            Next : Next
        Return Matrix4
    End Function

    <Description("*Create a new 4x4 roto-translation matrix for absolute positioning (Angles are degree)")>
    <Category("Math/Matrix")>
    Private Shared Function Mx4AbsolutePos(ByVal OriginVec() As Double, ByVal AngleX As Double, ByVal AngleY As Double, ByVal AngleZ As Double) As Double()()
        ' Builds the rotation first and then appends OriginVec as row 3, so the rotation does not
        ' move the origin.
        Dim Mx3 As Double()() = Mx3RotXYZ(AngleX, AngleY, AngleZ)
        Return Mx3ToMx4(Mx3, OriginVec)
    End Function

    <Description("*Create a new 3x3 rotation matrix for X,Y,Z axis (Angles are degree)")>
    <Category("Math/Matrix")>
    Private Shared Function Mx3RotXYZ(ByVal AngleX As Double, ByVal AngleY As Double, ByVal AngleZ As Double) As Double()()
        Dim Mx3 As Double()()
        ' Starting from identity, the result is Rx*Ry*Rz. With row vectors (v*M) the X rotation
        ' applies first, then Y, then Z; reordering these lines changes the result.
        Mx3 = EyeMatrix(3)
        Mx3 = MxMultiply(Mx3, Mx3RotX(AngleX))
        Mx3 = MxMultiply(Mx3, Mx3RotY(AngleY))
        Mx3 = MxMultiply(Mx3, Mx3RotZ(AngleZ))
        Return Mx3
    End Function

    <Description("*Create a new 3x3 rotation matrix for X axis (Angle is degree)")>
    <Category("Math/Matrix")>
    Private Shared Function Mx3RotX(ByVal Angle As Double) As Double()()
        Dim Theta As Double = DegToRad(Angle)
        Dim Mx3 As Double()() = EyeMatrix(3)
        ' For Angle=90, cos is about 0 and sin is 1, so the rows become [1,0,0],[0,0,1],[0,-1,0]
        ' and the row vector (0,1,0) maps to (0,0,1).
        Mx3(1)(1) = Math.Cos(Theta)
        Mx3(1)(2) = Math.Sin(Theta)
        Mx3(2)(1) = -Math.Sin(Theta)
        Mx3(2)(2) = Math.Cos(Theta)
        Return Mx3
    End Function

    <Description("*Create a new 3x3 rotation matrix for Y axis (Angle is degree)")>
    <Category("Math/Matrix")>
    Private Shared Function Mx3RotY(ByVal Angle As Double) As Double()()
        Dim Theta As Double = DegToRad(Angle)
        Dim Mx3 As Double()() = EyeMatrix(3)
        ' The minus sign sits at (0,2) here, while RotX and RotZ put it below the diagonal, so
        ' that Y rotates in the same sense under v*M.
        Mx3(0)(0) = Math.Cos(Theta)
        Mx3(0)(2) = -Math.Sin(Theta)
        Mx3(2)(0) = Math.Sin(Theta)
        Mx3(2)(2) = Math.Cos(Theta)
        Return Mx3
    End Function

    <Description("*Create a new 3x3 rotation matrix for Z axis (Angle is degree)")>
    <Category("Math/Matrix")>
    Private Shared Function Mx3RotZ(ByVal Angle As Double) As Double()()
        Dim Theta As Double = DegToRad(Angle)
        Dim Mx3 As Double()() = EyeMatrix(3)
        ' For Angle=90 the row vector (1,0,0) maps to row 0, which is (0,1,0).
        Mx3(0)(0) = Math.Cos(Theta)
        Mx3(0)(1) = Math.Sin(Theta)
        Mx3(1)(0) = -Math.Sin(Theta)
        Mx3(1)(1) = Math.Cos(Theta)
        Return Mx3
    End Function

    <Description("*Create a new 3x3 rotation matrix around space axis (Angle is degree)")>
    <Category("Math/Matrix")>
    Private Shared Function Mx3RotByAxis(ByVal uAxisVector() As Double, ByVal Angle As Double) As Double()()
        Dim Theta As Double = DegToRad(Angle)
        ' The axis is used as given, so the result is a pure rotation only when u^2+v^2+w^2=1;
        ' VectorUnit can normalize it first.
        Dim u As Double = uAxisVector(0), v As Double = uAxisVector(1), w As Double = uAxisVector(2)
        Dim CosTheta As Double = Math.Cos(Theta), SinTheta As Double = Math.Sin(Theta), OneMinusCosTheta As Double = 1 - CosTheta

        Dim Mx3 As Double()() = EyeMatrix(3)
        ' All nine entries are overwritten, so the identity start only sets the size. With axis
        ' (0,0,1) these formulas reduce to Mx3RotZ, e.g. entry (0,1) = SinTheta*w = sin.
        Mx3(0)(0) = OneMinusCosTheta * u * u + CosTheta
        Mx3(0)(1) = OneMinusCosTheta * u * v + SinTheta * w
        Mx3(0)(2) = OneMinusCosTheta * u * w - SinTheta * v
        Mx3(1)(0) = OneMinusCosTheta * u * v - SinTheta * w
        Mx3(1)(1) = OneMinusCosTheta * v * v + CosTheta
        Mx3(1)(2) = OneMinusCosTheta * v * w + SinTheta * u
        Mx3(2)(0) = OneMinusCosTheta * u * w + SinTheta * v
        Mx3(2)(1) = OneMinusCosTheta * v * w - SinTheta * u
        Mx3(2)(2) = OneMinusCosTheta * w * w + CosTheta
        Return Mx3
    End Function

    <Description("Extract from a 4x4 positioning matrix the origin vector (elements in the last row)")>
    <Category("Math/Matrix")>
    Public Shared Function GetMx4OriginVec(ByVal Mx4()() As Double) As Double()
        Dim V(2) As Double
        ' Reads row 3, where Mx3ToMx4 stores the origin.
        V(0) = Mx4(3)(0)
        V(1) = Mx4(3)(1)
        V(2) = Mx4(3)(2)
        Return V
    End Function

    <Description("Transform a 4x4 positioning matrix rotating around space axis in origin (Angle is degree)")>
    <Category("Math/Matrix")>
    Public Shared Function RotateMx4ByAxis(ByVal Mx4()() As Double, ByVal uAxisVector() As Double, ByVal Angle As Double) As Double()()
        ' Mx4ToMx3 returns copied, truncated rows, so Mx4 still holds its origin row when
        ' GetMx4OriginVec reads it below.
        Dim Mx3 As Double()() = Mx4ToMx3(Mx4)
        Dim AxisMx As Double()() = Mx3RotByAxis(uAxisVector, Angle)
        ' Multiplying by AxisMx on the right applies the axis rotation after the existing
        ' orientation under the row-vector convention.
        Dim Mx3Rot As Double()() = MxMultiply(Mx3, AxisMx)
        Dim Mx4Rot As Double()()
        Dim V() As Double = GetMx4OriginVec(Mx4)
        ' The origin is rotated about the global origin with the same matrix, so the whole
        ' placement turns rigidly about an axis through (0,0,0).
        Dim Vrot() As Double = VecMatrixMultiply(V, AxisMx)
        Mx4Rot = Mx3ToMx4(Mx3Rot, Vrot)
        Return Mx4Rot
    End Function

    <Description("Transform a 4x4 positioning matrix rotating around space axis in 3D point (Angle is degree)")>
    <Category("Math/Matrix")>
    Public Shared Function RotateMx4ByPointAndAxis(ByVal Mx4()() As Double, ByVal Point3D() As Double, ByVal uAxisVector() As Double, ByVal Angle As Double) As Double()()
        Dim Mx3 As Double()() = Mx4ToMx3(Mx4)
        Dim AxisMx As Double()() = Mx3RotByAxis(uAxisVector, Angle)
        ' The orientation is rotated exactly as in RotateMx4ByAxis; only the origin handling below
        ' differs.
        Dim Mx3Rot As Double()() = MxMultiply(Mx3, AxisMx)
        Dim Mx4Rot As Double()()
        ' Point3D is subtracted from the origin before the rotation and added back after it.
        Dim V() As Double = GetMx4OriginVec(Mx4) : V = VectorSub(V, Point3D)
        Dim Vrot() As Double = VectorAdd(VecMatrixMultiply(V, AxisMx), Point3D)
        Mx4Rot = Mx3ToMx4(Mx3Rot, Vrot)
        Return Mx4Rot
    End Function

    <Description("*Transform a 3x3 matrix rotating around space axis in origin (Angle is degree)")>
    <Category("Math/Matrix")>
    Private Shared Function RotateMx3ByAxis(ByVal Mx3()() As Double, ByVal uAxisVector() As Double, ByVal Angle As Double) As Double()()
        Dim AxisMx As Double()() = Mx3RotByAxis(uAxisVector, Angle)
        ' Same right-multiplication as the 4x4 version, applied to orientation only, with no
        ' origin to move.
        Return MxMultiply(Mx3, AxisMx)
    End Function
#End Region

#Region "Rectangle util functions"
    <Description("Create a new rectangle by endpoint coords")>
    <Category("Math/Rectangle")>
    <LicenseLevel(3)>
    Public Shared Function NewRect(ByVal Xmin As Double, ByVal Ymin As Double, ByVal Xmax As Double, ByVal Ymax As Double) As Double()
        ' The layout is (Xmin,Ymin,Xmax,Ymax); values are stored as given, with no reordering of
        ' min and max.
        Dim Rect() As Double = EmptyListDbl(4)
        Rect(0) = Xmin : Rect(1) = Ymin : Rect(2) = Xmax : Rect(3) = Ymax
        Return Rect
    End Function

    <Description("Create a new rectangle by left-bottom vertex and Width/Height")>
    <Category("Math/Rectangle")>
    <LicenseLevel(3)>
    Public Shared Function NewRectHW(ByVal Xmin As Double, ByVal Ymin As Double, ByVal Width As Double, ByVal Height As Double) As Double()
        Dim Rect() As Double = EmptyListDbl(4)
        ' Negative Width or Height leave Xmax/Ymax below Xmin/Ymin, because nothing reorders them.
        Rect(0) = Xmin : Rect(1) = Ymin : Rect(2) = Xmin + Width : Rect(3) = Ymin + Height
        Return Rect
    End Function

    <Description("Create a new rectangle by center and Width/Height")>
    <Category("Math/Rectangle")>
    <LicenseLevel(3)>
    Public Shared Function NewRectCenterHW(ByVal Xc As Double, ByVal Yc As Double, ByVal Width As Double, ByVal Height As Double) As Double()
        Dim Rect() As Double = EmptyListDbl(4)
        ' Half the size goes to each side of the center, e.g. center (10,5) with 4x2 gives
        ' (8,4,12,6).
        Rect(0) = Xc - Width / 2 : Rect(1) = Yc - Height / 2 : Rect(2) = Xc + Width / 2 : Rect(3) = Yc + Height / 2
        Return Rect
    End Function

    <Description("Return the height of a rectangle element")>
    <Category("Math/Rectangle")>
    <LicenseLevel(3)>
    Public Shared Function RectHeight(ByVal Rect() As Double) As Double
        If Rect.Length <> 4 Then Throw New Exception("Rect parameter must be a vector of 4 elements")
        ' Abs keeps the height positive even if Ymin and Ymax were passed in reverse order.
        Return Abs(Rect(3) - Rect(1))
    End Function
#End Region

End Class
