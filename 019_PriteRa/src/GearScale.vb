''' <summary>
''' Supplies named tooth-proportion values (minimum gear teeth, working and whole depth, gear and
''' pinion addendum) for a given pinion tooth count. The shared map is filled by InitializeScaleMap
''' the first time Scale is read and is reused afterward, so every caller of Scale gets the same
''' dictionary instances. Scale picks a set by tooth count and falls back to the key-0 set for other
''' positive counts.
''' </summary>
Public NotInheritable Class GearScale

    'Scale is a Dictionary of key/value pairs containing the data.
    Private Shared mScaleMap As Dictionary(Of Integer, Dictionary(Of String, Double))
    Public Shared Property Scale(numberOfTeeth) As Dictionary(Of String, Double)

        Get
            If mScaleMap Is Nothing Then
                InitializeScaleMap()
            End If

            Dim result As Dictionary(Of String, Double)

            ' A count of 6 to 9 gets its 22-degree set; any other positive count, such as 20, gets
            ' the key-0 full-depth set. A count of zero or less gets Nothing, so callers must check
            ' the result before reading from it.
            If numberOfTeeth > 5 AndAlso mScaleMap.ContainsKey(CInt(numberOfTeeth)) Then
                ' CInt rounds a fractional count before the lookup, so 9.4 reads the key-9 set,
                ' while 9.6 becomes 10, misses the map and falls through to the key-0 set. The
                ' dictionary returned is the stored instance, so a caller that edits it changes
                ' what every later read sees.
                result = mScaleMap.Item(CInt(numberOfTeeth))
            ElseIf numberOfTeeth > 0 Then
                ' A fraction such as 0.5 also passes the test above zero and gets the key-0 set.
                result = mScaleMap.Item(0)
            Else
                result = Nothing
            End If

            Return result
        End Get
        Set(ByVal value As Dictionary(Of String, Double))
        End Set
    End Property

    'Read the scale data into the ScaleMap.
    Private Shared Sub InitializeScaleMap()
        mScaleMap = New Dictionary(Of Integer, Dictionary(Of String, Double))

        Dim scalePhi22Teeth30dictionary As New Dictionary(Of String, Double)
        Dim scalePhi22Teeth31dictionary As New Dictionary(Of String, Double)
        Dim scalePhi22Teeth32dictionary As New Dictionary(Of String, Double)
        Dim scalePhi22Teeth33dictionary As New Dictionary(Of String, Double)
        Dim scalePhi22Teeth34dictionary As New Dictionary(Of String, Double)
        Dim scalePhi22Teeth35dictionary As New Dictionary(Of String, Double)
        Dim scaleDefaultdictionary As New Dictionary(Of String, Double)

        ' In every set the two addenda add up to WorkingDepth. Here 0.215 + 1.285 = 1.5, and in
        ' the default set 1 + 1 = 2, so keep that sum in step when changing any of the three
        ' values.
        scalePhi22Teeth30dictionary.Add("MinGearTeeth", 35)
        scalePhi22Teeth30dictionary.Add("WorkingDepth", 1.5)
        scalePhi22Teeth30dictionary.Add("WholeDepth", 1.666)
        scalePhi22Teeth30dictionary.Add("GearAddendum", 0.215)
        scalePhi22Teeth30dictionary.Add("PinionAddendum", 1.285)

        scalePhi22Teeth31dictionary.Add("MinGearTeeth", 34)
        scalePhi22Teeth31dictionary.Add("WorkingDepth", 1.56)
        scalePhi22Teeth31dictionary.Add("WholeDepth", 1.733)
        scalePhi22Teeth31dictionary.Add("GearAddendum", 0.27)
        scalePhi22Teeth31dictionary.Add("PinionAddendum", 1.29)

        scalePhi22Teeth32dictionary.Add("MinGearTeeth", 33)
        scalePhi22Teeth32dictionary.Add("WorkingDepth", 1.61)
        scalePhi22Teeth32dictionary.Add("WholeDepth", 1.788)
        scalePhi22Teeth32dictionary.Add("GearAddendum", 0.325)
        scalePhi22Teeth32dictionary.Add("PinionAddendum", 1.285)

        scalePhi22Teeth33dictionary.Add("MinGearTeeth", 32)
        scalePhi22Teeth33dictionary.Add("WorkingDepth", 1.65)
        scalePhi22Teeth33dictionary.Add("WholeDepth", 1.832)
        scalePhi22Teeth33dictionary.Add("GearAddendum", 0.38)
        scalePhi22Teeth33dictionary.Add("PinionAddendum", 1.27)

        scalePhi22Teeth34dictionary.Add("MinGearTeeth", 31)
        scalePhi22Teeth34dictionary.Add("WorkingDepth", 1.68)
        scalePhi22Teeth34dictionary.Add("WholeDepth", 1.865)
        scalePhi22Teeth34dictionary.Add("GearAddendum", 0.435)
        scalePhi22Teeth34dictionary.Add("PinionAddendum", 1.245)

        scalePhi22Teeth35dictionary.Add("MinGearTeeth", 30)
        scalePhi22Teeth35dictionary.Add("WorkingDepth", 1.695)
        scalePhi22Teeth35dictionary.Add("WholeDepth", 1.882)
        scalePhi22Teeth35dictionary.Add("GearAddendum", 0.49)
        scalePhi22Teeth35dictionary.Add("PinionAddendum", 1.205)

        scaleDefaultdictionary.Add("MinGearTeeth", 12)
        scaleDefaultdictionary.Add("WorkingDepth", 2)
        scaleDefaultdictionary.Add("WholeDepth", 2.25)
        scaleDefaultdictionary.Add("GearAddendum", 1)
        scaleDefaultdictionary.Add("PinionAddendum", 1)

        ' Keys 6 to 9 receive the sets whose MinGearTeeth run from 35 down to 32. Key 0 must be
        ' present, because Scale reads it for any positive count that has no key of its own.
        mScaleMap.Add(0, scaleDefaultdictionary)
        mScaleMap.Add(6, scalePhi22Teeth30dictionary)
        mScaleMap.Add(7, scalePhi22Teeth31dictionary)
        mScaleMap.Add(8, scalePhi22Teeth32dictionary)
        mScaleMap.Add(9, scalePhi22Teeth33dictionary)
    End Sub

    ''' <summary>
    ''' All members are Shared and the constructor is private, so the class is never instantiated
    ''' and is used only through GearScale.Scale.
    ''' </summary>
    Private Sub New()
    End Sub

End Class
