Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading

Public Module MiscUtil


    ''' <summary>
    ''' Check whether a value is between a range [low..high]
    ''' </summary>
    <Extension()>
    Public Function IsBetween(Of ItemType As IComparable)(value As ItemType,
                                                              lowLimit As ItemType,
                                                              highLimit As ItemType) As Boolean

        ' Both limits are inclusive. A Nothing value fails on CompareTo.
        Dim iComp As IComparable = value

        If iComp.CompareTo(lowLimit) < 0 Then Return False
        If iComp.CompareTo(highLimit) > 0 Then Return False

        Return True
    End Function

    <Extension()>
    Public Function GetVersionBuildDate(version As Version) As DateTime
        Dim buildDateTime As DateTime = New DateTime(2000, 1, 1).AddDays(version.Build)
        Dim ris = buildDateTime.AddSeconds(version.Revision * 2)
        If TimeZone.IsDaylightSavingTime(ris, TimeZone.CurrentTimeZone.GetDaylightChanges(ris.Year)) Then
            ris = ris.AddHours(1)
        End If
        Return ris
    End Function

    ' attenzione: questo richiede che la classe sia [Serializable (Of ItemType)]
    Public Function CloneSerializableObj(obj As Object) As Object
        Dim objectToClone As Object = Nothing
        Using strm As New MemoryStream()
            Dim binFormatter As New BinaryFormatter()
            binFormatter.Serialize(strm, obj)
            strm.Position = 0
            objectToClone = binFormatter.Deserialize(strm)
        End Using
        Return objectToClone
    End Function

    ''' <summary>
    ''' Wait up to a time period (or until a condition succeeds).
    ''' Sleep some time at the end of the loop
    ''' </summary>
    ''' <returns>True if condition is reached, False if timeout</returns>
    Public Function WaitFor(condition As Func(Of Boolean),
                            timeoutSecs As Integer) As Boolean

        If condition Is Nothing Then Return False
        ' 0 means the 10-second default. The count then becomes quarter-second ticks, so 10
        ' seconds allows 40 polls 250 ms apart, plus the time the condition itself takes.
        If timeoutSecs = 0 Then timeoutSecs = 10

        Try
            Thread.Sleep(50)
            timeoutSecs *= 4 ' 4 = quarti di secondo in un secondo

            ' The condition is checked before the first 250 ms sleep, so one already true
            ' returns after only the 50 ms pauses.
            While Not InteropUtility.RetryIfRPCCallRejected(condition, 0)

                Thread.Sleep(250)
                timeoutSecs -= 1
                If timeoutSecs <= 0 Then Return False
            End While

            Return True

        Catch ex As Exception
        Finally
            ' Runs on every exit, including early Return False and swallowed exceptions, which
            ' also end in False.
            Thread.Sleep(50)
        End Try

        Return False
    End Function

End Module
