''' <summary>
''' Shared counter state is held for the whole AppDomain.
''' </summary>
Public Class Unique
  Private Shared m_counter As Integer
  Public Shared Function GetUniqueIDByDate() As String
    Dim coeff As Integer = 1000
    Dim ret As String = ""

    ' The counter wraps modulo 1000, so after 999 the next suffix is 000. IDs differ only for up
    ' to 1000 calls within the same hundredth of a second.
    m_counter = (m_counter + 1) Mod coeff
    ret = Date.Now.ToString("yyyy-MM-dd-HH-mm-ss-ff", System.Globalization.CultureInfo.InvariantCulture) & "-" & m_counter.ToString("000")
    Return ret

  End Function

  Public Shared Function GetUniqueIDByGUID() As String
    ' Keeps the first three groups of the dashed form: 8+1+4+1+4 = 18 characters, 16 of them hex
    ' digits.
    Return Guid.NewGuid.ToString.Substring(0, 18)
  End Function

  ''' <summary>
  ''' Construct a composed string representing a relative path based on speficied
  ''' leaf name (file name)
  ''' </summary>
  ''' <param name="leafName">the leaf name (basically a file name)</param>
  ''' <returns>the composed path (i.e. 2010/October/25/blahblah)</returns>
  ''' <remarks>should be used to compose a filename for log server, trace and anywhere
  ''' you need to reflect an Yu Date</remarks>
  Public Shared Function GetComposedAppendPath(ByVal leafName As String) As String
    ' In a .NET format string \\ outputs one literal backslash. With invariant culture the month
    ' is spelled out in English and the day has two digits, then the separator and leaf follow.
    Return Date.Now.ToString("yyyy\\MMMM\\dd", System.Globalization.CultureInfo.InvariantCulture) & IO.Path.DirectorySeparatorChar & leafName
  End Function


  ''' <summary>
  ''' Construct a composed string representing a relative path based on speficied
  ''' leaf name (file name)
  ''' </summary>
  ''' <param name="leafName">the leaf name (basically a file name)</param>
  ''' <returns>the composed path (i.e. 2010/October/25/blahblah)</returns>
  ''' <remarks>should be used to compose a filename for log server, trace and anywhere
  ''' you need to reflect an Yu Date</remarks>
  Public Shared Function GetComposedAppendPath(ByVal leafName As String, ByVal startDate As Date) As String
    Return startDate.ToString("yyyy\\MMMM\\dd", System.Globalization.CultureInfo.InvariantCulture) & IO.Path.DirectorySeparatorChar & leafName
  End Function

  ''' <summary>
  ''' Restituisce il numero pretendo di zeri iniziali
  ''' </summary>
  ''' <param name="val"></param>
  ''' <param name="length"></param>
  ''' <returns></returns>
  ''' <remarks>Esempio, val=1, lenth=4 restituisce 0001</remarks>
  Public Shared Function FormatIntegerWith0LeftPadding(ByVal val As Integer, ByVal length As Integer) As String
    ' The format is length zeros, so val=42 and length=4 give "0042". Longer numbers are not
    ' cut: 12345 stays "12345". A length of 0 gives plain "42".
    Return val.ToString("".PadRight(length, "0"c))
  End Function
End Class

Public Class Misc
  ''' <summary>
  ''' Const, so the text is compiled into callers and a change needs them rebuilt.
  ''' </summary>
  Public Const INTERNALPREFIX As String = "_____RD_____INTERNAL_____RD_____"
End Class
