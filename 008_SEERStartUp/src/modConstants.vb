''' <summary>
''' Holds the table of selectable components. Assign_strings_Components fills thirteen of the 26
''' CompArr slots, each with an ID, a resource name and a distinct ImageIndex from 0 to 12. The
''' start-up form maps each list-view image position to the first slot with that ImageIndex, then
''' dispatches on its compID.
''' </summary>
Module modConstants

    Public Structure ComponentArray
        Dim compID As Short
        Dim compName As String
        Dim ImageIndex As Short
    End Structure


    ''' <summary>
    ''' Unfilled slots keep ImageIndex 0, so slot 0 must keep ImageIndex 0. Otherwise an empty slot
    ''' such as 4 would be the first match for image 0.
    ''' </summary>
    Public CompArr(25) As ComponentArray

    Public Sub Assign_strings_Components()
        ' On Error Resume Next

        CompArr(0).compID = 1001 'Shaft
        CompArr(0).compName = ResCompString(0)
        CompArr(0).ImageIndex = 0

        CompArr(1).compID = 1002 ' Cam
        CompArr(1).compName = ResCompString(1)
        CompArr(1).ImageIndex = 1

        CompArr(6).compID = 1007 ' Spur Gear
        CompArr(6).compName = ResCompString(6)
        CompArr(6).ImageIndex = 2

        CompArr(7).compID = 1008 ' Bevel Gear
        CompArr(7).compName = ResCompString(7)
        CompArr(7).ImageIndex = 3

        CompArr(8).compID = 1009 ' Worm Gear
        CompArr(8).compName = ResCompString(8)
        CompArr(8).ImageIndex = 4

        ' The lookup runs from slot 0 to UBound minus one, which is 24, so this slot is still
        ' reached. Image 5 maps here, and compID 1025 starts the rack gear.
        CompArr(24).compID = 1025 ' Rack Gear
        CompArr(24).compName = ResCompString(24)
        CompArr(24).ImageIndex = 5

        CompArr(12).compID = 1013 ' chains
        CompArr(12).compName = ResCompString(12)
        CompArr(12).ImageIndex = 6

        CompArr(2).compID = 1003 ' comp spring
        CompArr(2).compName = ResCompString(2)
        CompArr(2).ImageIndex = 7

        CompArr(3).compID = 1004 ' Extension Spring
        CompArr(3).compName = ResCompString(3)
        CompArr(3).ImageIndex = 8


        CompArr(11).compID = 1012 ' Synchronized Belt
        CompArr(11).compName = ResCompString(11)
        CompArr(11).ImageIndex = 9

        CompArr(10).compID = 1011 ' vbelt
        CompArr(10).compName = ResCompString(10)
        CompArr(10).ImageIndex = 10

        CompArr(13).compID = 1014 ' Beams
        CompArr(13).compName = ResCompString(13)
        CompArr(13).ImageIndex = 11

        CompArr(17).compID = 1018 ' Columns
        CompArr(17).compName = ResCompString(17)
        CompArr(17).ImageIndex = 12

    End Sub
End Module
