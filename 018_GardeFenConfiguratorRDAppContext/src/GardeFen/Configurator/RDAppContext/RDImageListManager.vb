' Builds and serves one shared Windows Forms image list in which every icon fills five consecutive
' slots: the plain image, then four copies with a state overlay drawn on top, so a slot index is
' the key's base times five plus the state value. The shared constructor loads the overlay bitmaps
' and one embedded 16x16 icon per image-key enumeration value, then expands each icon into its
' five-slot block. Callers get slots from GetImageIndex by key, by a common name through
' GetImageKeyByCommonName, or by a binding that names a file or a base64 blob. File and blob icons
' are decoded on first request, appended as a new block, and their base index is cached in a
' hashtable. Once a UI SynchronizationContext has been supplied through GetImageList, appended
' images are added through that context.
Imports GardeFen.Configurator.RDAppContext.GlobalsRD
Imports System.IO
Imports System.Threading
Imports GardeFen.VisualBasic.Utility

Namespace Global.GardeFen.Configurator.RDAppContext

    ''' <summary>
    ''' All members are Shared, so the whole program sees one image list. Every index handed out
    ''' points into m_RDImageList, which only ever grows by whole five-image blocks.
    ''' </summary>
    Public Class RDImageListManager

        'managed element image using an enumeration key, please modify only imgkey enumeration to change it 
        'it use enum imgkey as ico index

        Private Shared m_RDImageList As ImageList
        ''' <summary>
        ''' Holds one 16x16 image per image-key value, at the slot equal to that value. It is only a
        ''' staging list: AddIconsByImgKeyValues copies it into m_RDImageList, adding the overlay
        ''' variants as it goes.
        ''' </summary>
        Private Shared m_EnumImageList As ImageList
        ''' <summary>
        ''' Maps a file path string to the base slot of its block in m_FileIcoDictionary's owner
        ''' list. Hashtable compares keys case-sensitively by default, so the same file spelled with
        ''' different casing is loaded and appended twice.
        ''' </summary>
        Private Shared ReadOnly m_FileIcoDictionary As Hashtable
        ''' <summary>
        ''' Maps an incorporated icon name to the base slot of its block. The key is the name, not
        ''' the base64 content, so once a name is loaded any later blob sent under the same name
        ''' gets the first image back.
        ''' </summary>
        Private Shared ReadOnly m_IncorporatedIcoDictionary As Hashtable  '//value for dictionary is the key
        ''' <summary>
        ''' Slots per icon block: one base image plus four overlays, matching the five entries of
        ''' _Overlayers. Changing it breaks every index already computed, because all the index
        ''' formulas multiply or round by it.
        ''' </summary>
        Private Const NUM_OVERLAY = 5
        ''' <summary>
        ''' Stays Nothing until GetImageList(UIContext) is called. While it is Nothing,
        ''' AddIconThreadSafe adds images directly on the calling thread. That is always the case
        ''' inside the shared constructor, which runs before any caller could set it.
        ''' </summary>
        Private Shared m_SyncronizationContext As SynchronizationContext
        ''' <summary>
        ''' The shared constructor has already filled the list before this can run, so the caller
        ''' receives the complete set of enumeration blocks.
        ''' </summary>
        Public Shared Function GetImageList() As System.Windows.Forms.ImageList
            Try
                Return m_RDImageList
            Catch exc As Exception
                VBNetUtility.ErrHandlerRaise(exc, "")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Apart from returning the list, this stores the caller's context for every later icon
        ''' addition. Each call replaces the context stored by the previous one.
        ''' </summary>
        Public Shared Function GetImageList(UIContext As SynchronizationContext) As System.Windows.Forms.ImageList
            Try
                m_SyncronizationContext = UIContext
                Return m_RDImageList
            Catch exc As Exception
                VBNetUtility.ErrHandlerRaise(exc, "")
            End Try
            Return Nothing
        End Function
        'pointer to array of num images for overlay
        Private Shared ReadOnly _Overlayers(NUM_OVERLAY - 1) As Image
        ''' <summary>
        ''' Base slot of a key, with no overlay. The key is a numeric string, for example "3" gives
        ''' 3 * 5 = 15. A non-numeric string such as the empty result of GetImageKeyByCommonName
        ''' makes CInt throw.
        ''' </summary>
        Public Shared Function GetImageIndex(eImageKey As String) As Integer
            GetImageIndex = CInt(eImageKey) * NUM_OVERLAY
        End Function
        ''' <summary>
        ''' Adds the state value as an offset inside the key's block. For example, key "3" with a
        ''' state whose value is 2 gives 15 + 2 = 17. The state must stay below NUM_OVERLAY or the
        ''' result lands in the next key's block.
        ''' </summary>
        Public Shared Function GetImageIndex(eImageKey As String, eState As GlobalsRD.Enumerate.E_ELEMENT_IMGSTATE) As Integer
            GetImageIndex = CInt(eImageKey) * NUM_OVERLAY + eState
        End Function
        ''' <summary>
        ''' Maps a short lowercase word to an image-key value, returned as a string so it can be
        ''' passed straight to GetImageIndex(String). Several words map to keys with unrelated
        ''' names, for example "error" to WARNING and "log" to CLIPBOARD.
        ''' </summary>
        Public Shared Function GetImageKeyByCommonName(eImageName As String) As String
            ' Matching ignores case because the input is lowered with the invariant culture first,
            ' so "Save" and "SAVE" both match "save".
            Select Case eImageName.ToLowerInvariant
                Case "save" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.SAVE
                Case "user" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.USER_MODIFY
                Case "data" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.VALUE_INPUT
                Case "error" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.WARNING
                Case "input" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.PROFILE
                Case "snap" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.SNAPSHOT
                Case "folder" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.FOLDER_OPENED
                Case "copy" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.MENU_ITEM_COPY
                Case "paste" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.MENU_ITEM_PASTE
                Case "clear" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.MENU_ITEM_CLEAR
                Case "tree" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.MENU_ITEM_EXPANDALL
                Case "list" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.MENU_ITEM_COLLAPSEALL
                Case "exit" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.EXIT_PROCESS
                Case "play" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.RDAPPLICATION_PLAYER
                Case "warn" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.WARNINFO
                Case "update" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.LIVEUPDATE
                Case "handler" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.EXIT_GROUP
                Case "log" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.CLIPBOARD
                Case "detail" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.TOGGLE
                Case "search" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.SEARCH
                Case "select" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.SELECTCASE
                Case "choice" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.CASEITEM
                Case "check" : GetImageKeyByCommonName = GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.CHECKER
                ' An unmatched name returns an empty string rather than a key, so callers need to
                ' check the result before converting it to an index.
                Case Else : GetImageKeyByCommonName = ""
            End Select
        End Function
        ''' <summary>
        ''' Rounds any slot down to the start of its block, then adds the state. For example, slot
        ''' 17 with a state value of 4 gives (17 \ 5) * 5 + 4 = 19. This is how the cached base
        ''' indexes of file and blob icons are turned into state slots.
        ''' </summary>
        Public Shared Function GetImageIndex(iImageIndex As Integer, eState As GlobalsRD.Enumerate.E_ELEMENT_IMGSTATE) As Integer
            GetImageIndex = (iImageIndex \ NUM_OVERLAY) * NUM_OVERLAY + eState
        End Function
        ''' <summary>
        ''' Formats the index as six zero-padded digits, for example 42 gives "IMG_000042.png".
        ''' Indexes above 999999 simply print more digits.
        ''' </summary>
        Public Shared Function GetIcoFileName(index As Integer) As String
            GetIcoFileName = "IMG_" & index.ToString("000000") & ".png"
        End Function
        Public Shared Function GetImageIndex(iconBindingType As GlobalsRD.Enumerate.E_ICON_BINDING_TYPE, _
             iconBindingName As String, ByRef iconBindingValue As String _
             ) As Integer
            ' Convenience overload that always asks for the NORMAL state of the binding.
            Return GetImageIndex(iconBindingType, iconBindingName, iconBindingValue, GlobalsRD.Enumerate.E_ELEMENT_IMGSTATE.NORMAL)
        End Function
        ''' <summary>
        ''' iconBindingValue is a file path for FILE bindings, a base64 blob for INCORPORATED
        ''' bindings, and a numeric key string for RESOURCE bindings. For FILE and INCORPORATED, a
        ''' miss in the cache appends a new block and then reads its base index back from the same
        ''' cache.
        ''' </summary>
        Public Shared Function GetImageIndex(iconBindingType As GlobalsRD.Enumerate.E_ICON_BINDING_TYPE, _
                                             iconBindingName As String, ByRef iconBindingValue As String, _
                                             eState As GlobalsRD.Enumerate.E_ELEMENT_IMGSTATE _
                                             ) As Integer
            ' If the error handler returns normally, the function reaches its end without a Return
            ' and yields the Integer default 0, which is the base slot of key value 0.
            Try
10:             Select Case iconBindingType
                    ' The cache lookup uses the path string exactly as given. A path that fails to
                    ' load is cached too, pointing at a copy of the Unknown icon, so it is never
                    ' retried.
                    Case GlobalsRD.Enumerate.E_ICON_BINDING_TYPE.FILE
                        'read from file (update imagelist with new icon)
20:                     If m_FileIcoDictionary.Contains(iconBindingValue) Then
                            'already loaded return index
30:                         Return GetImageIndex(CInt(m_FileIcoDictionary(iconBindingValue)), eState)
                        Else
                            'load icon in imagelist
40:                         Call AddIconByFileName(iconBindingValue)
50:                         Return GetImageIndex(CInt(m_FileIcoDictionary(iconBindingValue)), eState)
                        End If
                    ' The cache is keyed by iconBindingName. iconBindingValue is only decoded the
                    ' first time a name is seen.
                    Case GlobalsRD.Enumerate.E_ICON_BINDING_TYPE.INCORPORATED
                        'read a blob(base64) associated with an expression iniside application context
60:                     If m_IncorporatedIcoDictionary.Contains(iconBindingName) Then
                            'already loaded return index
70:                         Return GetImageIndex(CInt(m_IncorporatedIcoDictionary(iconBindingName)), eState)
                        Else
                            'decode and load icon in imagelist
80:                         Call AddIconByIncorporated(iconBindingName, iconBindingValue)
                            'iconBindingValue not carry base64, it needs to read it from imagelist value
90:                         Return GetImageIndex(CInt(m_IncorporatedIcoDictionary(iconBindingName)), eState)
                        End If

                    ' The value is used as a key string, and eState is ignored here, so RESOURCE
                    ' bindings always get the key's base image.
                    Case GlobalsRD.Enumerate.E_ICON_BINDING_TYPE.RESOURCE
                        'predefined commonName
100:                    Return GetImageIndex(iconBindingValue)
                    ' Unlike RESOURCE, this branch keeps eState, so the Unknown icon can still
                    ' show an overlay.
                    Case GlobalsRD.Enumerate.E_ICON_BINDING_TYPE.UNKNOWN
                        'predefined commonName
110:                    Return GetImageIndex(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.UNKNOWN, eState)

                    ' Any other binding type throws, and the Catch below hands the exception to
                    ' the error handler.
                    Case Else
                        Throw New Exception("Icon Binding " & iconBindingType.ToString & " not implemented.")
                End Select

            Catch exc As Exception
                VBNetUtility.ErrHandlerRaise(exc, "")
            End Try
        End Function
        ''' <summary>
        ''' Appends one five-slot block for an image file. The base slot is recorded in
        ''' m_FileIcoDictionary so GetImageIndex can find it afterwards.
        ''' </summary>
        Private Shared Sub AddIconByFileName(ByVal fileName As String)
            Dim icoFile As Drawing.Image
            Try
100:
                ' Count is read before anything is added, so it is the slot where this block's
                ' base image will land. Because the list grows only in whole blocks, this value is
                ' always a multiple of five.
                Dim index As Integer = m_RDImageList.Images.Count
                Try
120:
                    ' GDI+ keeps a file locked for the lifetime of a Bitmap built from it. Copying
                    ' into a second Bitmap lets the Using release the file while the copy stays
                    ' usable.
                    Using fileBitmap As New Bitmap(fileName)
                        icoFile = New Bitmap(fileBitmap)
                    End Using
                Catch ex As Exception
130:                icoFile = m_RDImageList.Images(GetImageIndex(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.UNKNOWN))
                End Try
                ' If the file could not be read, icoFile is now the Unknown key's base image. The
                ' path is still recorded, so the block is filled with the Unknown icon and its
                ' overlays.
                Call m_FileIcoDictionary.Add(fileName, index)
140:            Call AddIconThreadSafe(icoFile)
                'aggiungi gli overlayers disponibile per l'elemento
160:            Call AddOverlayers(icoFile)
            Catch exc As Exception
                VBNetUtility.ErrHandlerRaise(exc, "")
            End Try
        End Sub
        ''' <summary>
        ''' Send runs the add synchronously on the stored context. When it returns the image is in
        ''' the list, so the next Images.Count read already reflects it.
        ''' </summary>
        Private Shared Sub AddIconThreadSafe(icon As Drawing.Image)
            If m_SyncronizationContext Is Nothing Then
                m_RDImageList.Images.Add(icon)
            Else
                m_SyncronizationContext.Send(AddressOf _AddIconThreadSafe, icon)
            End If
        End Sub

        ''' <summary>
        ''' Callback passed to Send. The state object carries the image to add.
        ''' </summary>
        Private Shared Sub _AddIconThreadSafe(state As Object)
            m_RDImageList.Images.Add(CType(state, Drawing.Image))
        End Sub

        ''' <summary>
        ''' Same flow as AddIconByFileName, but the image bytes come from a base64 string and the
        ''' block is recorded under iconName.
        ''' </summary>
        Private Shared Sub AddIconByIncorporated(ByVal iconName As String, ByRef base64value As String)
            Try
10:
                ' As with files, the current count is captured first and becomes the base slot of
                ' the new block.
                Dim index As Integer = m_RDImageList.Images.Count
                Dim oIcon As Drawing.Image

                Dim st As MemoryStream = Nothing
                Try
20:
                    ' Malformed base64 throws here and is handled like an unreadable image: the
                    ' Unknown icon is used instead.
                    Dim decodeByte As Byte() = Convert.FromBase64String(base64value)
30:                 st = New MemoryStream(decodeByte)
40:
                    ' A Bitmap built from a stream needs the stream to stay open for its lifetime.
                    ' The copy made inside the Using removes that need, so the stream can be
                    ' closed in Finally.
                    Using streamBitmap As New Bitmap(st)
                        oIcon = New Bitmap(streamBitmap)
                    End Using
                Catch ex As Exception
50:                 oIcon = m_RDImageList.Images(GetImageIndex(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.UNKNOWN))
                Finally
60:                 If st IsNot Nothing Then
                        ' Closes the stream on both the success and the fallback paths.
                        st.Close()
                    End If
                End Try
70:             Call m_IncorporatedIcoDictionary.Add(iconName, index)
80:             Call AddIconThreadSafe(oIcon)
90:             Call AddOverlayers(oIcon)      'aggiungi gli overlayers disponibile per l'elemento
            Catch exc As Exception
                ' This method reports errors through ErrHandler, while the other loaders use
                ' ErrHandlerRaise.
                VBNetUtility.ErrHandler(exc, "")
            End Try
        End Sub
        ''' <summary>
        ''' Fills m_EnumImageList so that the slot for each image-key value holds that key's icon.
        ''' It first sizes the list by the largest key value, then overwrites individual slots with
        ''' embedded resources.
        ''' </summary>
        Private Shared Sub LoadBaseImgKeyImageList()
            Dim unknownIcon As Icon
            Dim maxValue As Integer
            Dim s As Integer
            Dim i As Integer
            Try
20:             m_EnumImageList = New ImageList
                maxValue = 0
                ' Every image added to this list is scaled to 16x16, matching the size
                ' Read16x16IconFromAssembly loads.
                m_EnumImageList.ImageSize = New Size(16, 16)
                Dim t As Type = GetType(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY)
                Dim info As System.Reflection.FieldInfo
50:             For Each info In t.GetFields()
                    ' Reads each enumeration field's value by reflection and converts it to an
                    ' integer, so the loop below can keep the largest value.
                    Dim name As String = t.InvokeMember(info.Name, System.Reflection.BindingFlags.GetField, Nothing, Nothing, Nothing)
                    s = VBNetUtility.CSafeInt(name)
                    ' Only the largest value matters: every slot from 0 up to it gets a
                    ' placeholder, so gaps in the enumeration still have an image.
                    If maxValue < s Then
                        maxValue = s
                    End If
                Next info
                ' The Unknown icon is used as the placeholder for every slot. Keys that get no
                ' dedicated resource below keep this icon.
                unknownIcon = Read16x16IconFromAssembly("Unknown.ico")
70:             For i = 0 To maxValue ' ImgKey length 
                    ' One placeholder per value from 0 to maxValue, so an image's position always
                    ' equals its key value. The assignments below depend on that.
                    m_EnumImageList.Images.Add(unknownIcon)
                Next
100:            m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.ACTION)) = Read16x16IconFromAssembly("Action.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.GETINPUT)) = Read16x16IconFromAssembly("GetInput.ico").ToBitmap
150:            m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.CHOICE)) = Read16x16IconFromAssembly("Choice.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.CHOICE_ELSE)) = Read16x16IconFromAssembly("ChoiceElse.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.CLIPBOARD)) = Read16x16IconFromAssembly("Clipboard.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.TOGGLE)) = Read16x16IconFromAssembly("Toggle.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.DOT)) = Read16x16IconFromAssembly("Dot.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.EXPRESSION)) = Read16x16IconFromAssembly("Function.ico").ToBitmap
200:            m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.TYPE)) = Read16x16IconFromAssembly("Type.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.GROUP)) = Read16x16IconFromAssembly("Group.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.GROUP_VAR)) = Read16x16IconFromAssembly("Vars.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.NEW_PROCESS)) = Read16x16IconFromAssembly("NewProcess.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.NODE_COND)) = Read16x16IconFromAssembly("NodeConditional.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.PROCESS_PROPERTY)) = Read16x16IconFromAssembly("ProcessProperties.ico").ToBitmap
250:            m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.RULE_DESIGN)) = Read16x16IconFromAssembly("RuleDesign.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.VALUE_INPUT)) = Read16x16IconFromAssembly("VarValue.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.VAR)) = Read16x16IconFromAssembly("Var.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.VAR_THREESTATE)) = Read16x16IconFromAssembly("VarCondition.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.VAR_INPUT)) = Read16x16IconFromAssembly("VarInput.ico").ToBitmap
300:            m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.PROCESS)) = Read16x16IconFromAssembly("Process.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.EDITABLE)) = Read16x16IconFromAssembly("Editable.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.ACCETTA)) = Read16x16IconFromAssembly("Accetta.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.BOM)) = Read16x16IconFromAssembly("Bom.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.BOMUPDATE)) = Read16x16IconFromAssembly("BomUpdate.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.CONSTANT)) = Read16x16IconFromAssembly("Constant.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.USER_CREATOR)) = Read16x16IconFromAssembly("UserCreator.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.USER_MODIFY)) = Read16x16IconFromAssembly("UserModify.ico").ToBitmap
350:            m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.ELEMENT_DELETE)) = Read16x16IconFromAssembly("Delete.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.ELEMENT_NEW)) = Read16x16IconFromAssembly("New.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.OK)) = Read16x16IconFromAssembly("Ok.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.CANCEL)) = Read16x16IconFromAssembly("Cancel.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.MATERIAL)) = Read16x16IconFromAssembly("Material.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.MATERIALADD)) = Read16x16IconFromAssembly("MaterialAdd.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.MATERIALDELETE)) = Read16x16IconFromAssembly("MaterialDelete.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.MATERIALUPDATE)) = Read16x16IconFromAssembly("MaterialUpdate.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.MATERIALOPERATION)) = Read16x16IconFromAssembly("MaterialOperation.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.MATERIAL_WITH_CONDITIONS)) = Read16x16IconFromAssembly("MaterialWithConditions.ico").ToBitmap
400:            m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.LINK)) = Read16x16IconFromAssembly("Link.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.SET_VAR)) = Read16x16IconFromAssembly("Set.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.ITEM)) = Read16x16IconFromAssembly("ItemThree.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.FAIL)) = Read16x16IconFromAssembly("Problem.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.WARNING)) = Read16x16IconFromAssembly("Warning.ico").ToBitmap
450:            m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.IFTHENELSE)) = Read16x16IconFromAssembly("IfThenElse.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.LOOPWHILE)) = Read16x16IconFromAssembly("While.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.LOOPFOREACH)) = Read16x16IconFromAssembly("ForEach.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.ELSE)) = Read16x16IconFromAssembly("Else.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.THEN)) = Read16x16IconFromAssembly("Then.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.SELECTCASE)) = Read16x16IconFromAssembly("SelectCase.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.CASEITEM)) = Read16x16IconFromAssembly("CaseItem.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.CASEELSE)) = Read16x16IconFromAssembly("CaseElse.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.BALL)) = Read16x16IconFromAssembly("Ball.ico").ToBitmap
500:            m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.OPEN)) = Read16x16IconFromAssembly("Open.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.SAVE)) = Read16x16IconFromAssembly("Save.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.SEARCH)) = Read16x16IconFromAssembly("Search.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.HELP)) = Read16x16IconFromAssembly("Help.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.STOP)) = Read16x16IconFromAssembly("Stop.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.EXEC)) = Read16x16IconFromAssembly("Exec.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.EXEC_WITH_DATAFILE)) = Read16x16IconFromAssembly("ExecWithDataFile.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.EXEC_STEP_BY_STEP)) = Read16x16IconFromAssembly("StepExec.ico").ToBitmap
550:            m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.PAUSE)) = Read16x16IconFromAssembly("Pause.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.TYPE_FIELD)) = Read16x16IconFromAssembly("TypeField.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.TYPES)) = Read16x16IconFromAssembly("Types.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.MATERIALGROUP)) = Read16x16IconFromAssembly("MaterialGroup.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.MATERIALGROUP_WITH_CONDITIONS)) = Read16x16IconFromAssembly("MaterialGroupWithConditions.ico").ToBitmap
600:            m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.CALLBOM)) = Read16x16IconFromAssembly("CallBOM.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.CALLBOM_WITH_CONDITIONS)) = Read16x16IconFromAssembly("CallBOMWithConditions.ico").ToBitmap
650:            m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.PROFILES)) = Read16x16IconFromAssembly("Profiles.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.DECLARATIONS)) = Read16x16IconFromAssembly("Declarations.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.PROFILE)) = Read16x16IconFromAssembly("Profile.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.SNAPSHOT)) = Read16x16IconFromAssembly("Snapshot.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.EXIT_PROCESS)) = Read16x16IconFromAssembly("ExitProcess.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.EXIT_GROUP)) = Read16x16IconFromAssembly("ExitGroup.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.EXIT_ITERATION)) = Read16x16IconFromAssembly("ExitIteration.ico").ToBitmap
700:            m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.GROUP_PARAMETER_DEFS)) = Read16x16IconFromAssembly("Parameters.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.PAR)) = Read16x16IconFromAssembly("Parameter.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.LIST_ADD)) = Read16x16IconFromAssembly("ListAdd.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.LIST_REMOVE)) = Read16x16IconFromAssembly("ListRemove.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.FOLDER_OPENED)) = Read16x16IconFromAssembly("FolderOpened.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.FOLDER_CLOSED)) = Read16x16IconFromAssembly("FolderClosed.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.MENU_ITEM_COPY)) = Read16x16IconFromAssembly("MenuItemCopy.ico").ToBitmap
750:            m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.MENU_ITEM_CUT)) = Read16x16IconFromAssembly("MenuItemCut.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.MENU_ITEM_PASTE)) = Read16x16IconFromAssembly("MenuItemPaste.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.MENU_ITEM_CLEAR)) = Read16x16IconFromAssembly("MenuItemClear.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.MENU_ITEM_EXPANDALL)) = Read16x16IconFromAssembly("MenuItemExpandAll.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.MENU_ITEM_COLLAPSEALL)) = Read16x16IconFromAssembly("MenuItemCollapseAll.ico").ToBitmap
                ' This key reuses the same resource as the SUPPRESS overlay in InitOverlayImages,
                ' so the menu item and the overlay look the same.
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.MENU_ITEM_SUPPRESS)) = Read16x16IconFromAssembly("Overlay-Soppresso.ico").ToBitmap
                ' Reuses the BREAKPOINT overlay resource, so the menu image matches the overlay
                ' drawn on breakpointed elements.
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.MENU_ITEM_BREAKPOINT)) = Read16x16IconFromAssembly("Overlay-BreakPoint.ico").ToBitmap
800:            m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.RDAPPLICATION_PLAYER)) = Read16x16IconFromAssembly("RDApplicationPlayer.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.GROUP_WITH_CONDITIONS)) = Read16x16IconFromAssembly("GroupWithConditions.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.WARNINFO)) = Read16x16IconFromAssembly("WarnInfo.ico").ToBitmap
850:            m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.COL_ADD)) = Read16x16IconFromAssembly("ColAdd.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.COL_REMOVE)) = Read16x16IconFromAssembly("ColRemove.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.OUTROW_ADD)) = Read16x16IconFromAssembly("OutRowAdd.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.OUTROW_REMOVE)) = Read16x16IconFromAssembly("OutRowRemove.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.LIVEUPDATE)) = Read16x16IconFromAssembly("LiveUpdate.ico").ToBitmap
900:            m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.UNDO)) = Read16x16IconFromAssembly("Undo.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.REDO)) = Read16x16IconFromAssembly("Redo.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.CHECKER)) = Read16x16IconFromAssembly("Checker.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.NAVBACK)) = Read16x16IconFromAssembly("NavBack.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.NAVFWRD)) = Read16x16IconFromAssembly("NavFwrd.ico").ToBitmap

950:            m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.FIELD_HIDDEN)) = Read16x16IconFromAssembly("FieldHidden.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.FIELD_VISEXP)) = Read16x16IconFromAssembly("FieldVisExp.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.SET_FUNC)) = Read16x16IconFromAssembly("Set_Func.ico").ToBitmap

960:            m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.OUT_ARROW)) = Read16x16IconFromAssembly("OUT.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.OUT_ROW)) = Read16x16IconFromAssembly("OUT_Orange.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.NODE_CONDLOOP)) = Read16x16IconFromAssembly("CondNodeLoop.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.EXIT_LOOP)) = Read16x16IconFromAssembly("ExitLoop.ico").ToBitmap
970:            m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.COLLAPSE)) = Read16x16IconFromAssembly("Collapse.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.EXPAND)) = Read16x16IconFromAssembly("Expand.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.CONSTANT_TAG)) = Read16x16IconFromAssembly("ConstantTag.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.REMARKS)) = Read16x16IconFromAssembly("Remarks.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.PROCESS_CALL)) = Read16x16IconFromAssembly("CallSubprocess.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.OPTIONS)) = Read16x16IconFromAssembly("Options.ico").ToBitmap
                ' Reuses the LOCKED overlay resource as a stand-alone image.
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.ITEM_LOCKED)) = Read16x16IconFromAssembly("Overlay-Locked.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.LOCK_GOLD)) = Read16x16IconFromAssembly("Lock.ico").ToBitmap
980:            m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.FUNCSET)) = Read16x16IconFromAssembly("FunctionSet.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.FUNCITEM)) = Read16x16IconFromAssembly("FunctionItem.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.CALLFUNC)) = Read16x16IconFromAssembly("CallFunction.ico").ToBitmap
990:            m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.ITEM_LINKED)) = Read16x16IconFromAssembly("Overlay-Linked.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.SET_STRUCT)) = Read16x16IconFromAssembly("Set_Struct.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.FILE_DLL)) = Read16x16IconFromAssembly("FileDLL.ico").ToBitmap
                m_EnumImageList.Images(CInt(GlobalsRD.Enumerate.E_ELEMENT_IMGKEY.EXEC_ON_VALUES)) = Read16x16IconFromAssembly("ExecOnValues.ico").ToBitmap
            Catch exc As Exception
                VBNetUtility.ErrHandlerRaise(exc, "")
            End Try
        End Sub
        ''' <summary>
        ''' Expands each enumeration image into a five-slot block. For example, if the largest key
        ''' value were 2, this would produce 15 slots, with key 2's base at 10 and its overlays at
        ''' 11 to 14. File and blob blocks appended later start at 15.
        ''' </summary>
        Private Shared Sub AddIconsByImgKeyValues()
            Dim i As Integer
            Try
                ' A new list replaces any earlier one. It must be built before anything is
                ' appended through AddIconByFileName or AddIconByIncorporated.
                m_RDImageList = New ImageList
                Dim maxIndex As Integer = m_EnumImageList.Images.Count
                ' The base image is added before its four overlays, which keeps the block layout
                ' base + state that every GetImageIndex overload assumes.
                For i = 0 To maxIndex - 1
                    'add image
                    m_RDImageList.Images.Add(m_EnumImageList.Images(i))
                    'add overlayers
                    Call AddOverlayers(m_EnumImageList.Images(i))
                Next
            Catch exc As Exception
                VBNetUtility.ErrHandlerRaise(exc, "")
            End Try
        End Sub

        ''' <summary>
        ''' Fills _Overlayers, indexed by the state enumeration. The NORMAL slot stays Nothing so
        ''' each state value equals its offset in a block. AddOverlayers reads only slots 1 to 4, so
        ''' the empty slot is never drawn.
        ''' </summary>
        Private Shared Sub InitOverlayImages()
            Try
100:            _Overlayers(GlobalsRD.Enumerate.E_ELEMENT_IMGSTATE.NORMAL) = Nothing
                'IMPORTANT : carichiamo solo i 4 overlay . IL primo frame (0) lo teniamo vuoto in modo da poter utilizzare
                'la tecnica dell'offset in collezioni indicizzate
120:            _Overlayers(GlobalsRD.Enumerate.E_ELEMENT_IMGSTATE.SUPPRESS) = Read16x16IconFromAssembly("Overlay-Soppresso.ico").ToBitmap
130:            _Overlayers(GlobalsRD.Enumerate.E_ELEMENT_IMGSTATE.BREAKPOINT) = Read16x16IconFromAssembly("Overlay-BreakPoint.ico").ToBitmap
140:            _Overlayers(GlobalsRD.Enumerate.E_ELEMENT_IMGSTATE.LOCKED) = Read16x16IconFromAssembly("Overlay-Locked.ico").ToBitmap
150:            _Overlayers(GlobalsRD.Enumerate.E_ELEMENT_IMGSTATE.LINK) = Read16x16IconFromAssembly("Overlay-Linked.ico").ToBitmap
            Catch exc As Exception
                VBNetUtility.ErrHandlerRaise(exc, "")
            End Try
        End Sub
        'Impostazione del metodo per l'aggiunta degli Overlayers
        Private Shared Sub AddOverlayers(oOriginalImage As Image)
            ' The four composites are added in state order 1 to 4, right after their base image,
            ' so each lands at base + state. Reordering these calls would swap which overlay a
            ' state shows.
            Try
120:            AddIconThreadSafe(CreateOverlay(oOriginalImage, _Overlayers(1)))
130:            AddIconThreadSafe(CreateOverlay(oOriginalImage, _Overlayers(2)))
140:            AddIconThreadSafe(CreateOverlay(oOriginalImage, _Overlayers(3)))
150:            AddIconThreadSafe(CreateOverlay(oOriginalImage, _Overlayers(4)))
            Catch exc As Exception
                VBNetUtility.ErrHandlerRaise(exc, "")
            End Try
        End Sub

        ''' <summary>
        ''' Returns a new bitmap with the overlay drawn at the top-left corner over a copy of the
        ''' original. The original is left unchanged and can still be used as the block's base
        ''' image.
        ''' </summary>
        Private Shared Function CreateOverlay(ByVal original As Image, ByVal overlay As Image) As Image
            Dim g As Graphics = Nothing
            Try
10:
                ' Copying first keeps the caller's image untouched and gives Graphics.FromImage a
                ' bitmap it can draw on.
                Dim newIcon As Bitmap = New Bitmap(original)
20:             g = Graphics.FromImage(newIcon)
30:             g.DrawImage(overlay, 0, 0)
40:             Return newIcon
            Catch exc As Exception
                VBNetUtility.ErrHandlerRaise(exc, "")
            Finally
                ' The Graphics object is disposed on both the success and the failure paths. The
                ' returned bitmap is not disposed and becomes owned by the caller.
                If Not g Is Nothing Then
                    g.Dispose()
                End If
            End Try
            ' Reached only when drawing failed and the error handler returned. AddIconThreadSafe
            ' would then receive Nothing.
            Return Nothing
        End Function
        ''' <summary>
        ''' Loads an embedded icon at 16x16. Callers in this class immediately call ToBitmap on the
        ''' result, so a Nothing returned after a failure turns into a failure in the caller's own
        ''' Try.
        ''' </summary>
        Public Shared Function Read16x16IconFromAssembly(ByVal sImageName As String) As Icon
            Try
5:
                ' Manifest resource names here are built as the assembly's simple name, a dot, and
                ' the file name. For example, "Action.ico" in an assembly named X is looked up as
                ' "X.Action.ico".
                Dim sNameSpace As String = GetRDExecutingAssembly.GetName.Name & "." & sImageName
                Dim s As Stream
10:             s = GetRDExecutingAssembly.GetManifestResourceStream(sNameSpace)
                ' The stream is disposed when the Using ends, after the Icon has been built from
                ' it.
                Using s
50:                 Return New System.Drawing.Icon(s, 16, 16)
                End Using
            Catch exc As Exception
                ' ErrHandler receives the image name, so a missing resource can be identified in
                ' the error report.
                VBNetUtility.ErrHandler(exc, sImageName)
            End Try
            ' Reached only after a failure, so the caller always receives either an icon or
            ' Nothing.
            Return Nothing
        End Function
        ''' <summary>
        ''' Returns the assembly that contains this class, which is where all the .ico resources
        ''' above are embedded.
        ''' </summary>
        Public Shared Function GetRDExecutingAssembly() As System.Reflection.Assembly

            ' A Static local keeps its value between calls, so the assembly is looked up once and
            ' then reused.
            Static m_RDApplicationExecutingAssemblies As System.Reflection.Assembly = Nothing
            If m_RDApplicationExecutingAssemblies Is Nothing Then
                m_RDApplicationExecutingAssemblies = System.Reflection.Assembly.GetExecutingAssembly
            End If
            Return m_RDApplicationExecutingAssemblies

        End Function

        ''' <summary>
        ''' Runs once, before the first use of any Shared member. ReadOnly shared fields such as the
        ''' two dictionaries can only be assigned here.
        ''' </summary>
        Shared Sub New()
            Try
                ' 100 is only the starting capacity. Both tables grow as more file and blob icons
                ' are added.
                m_FileIcoDictionary = New Hashtable(100)
                m_IncorporatedIcoDictionary = New Hashtable(100)
10:             InitOverlayImages()
15:             LoadBaseImgKeyImageList()
20:             AddIconsByImgKeyValues()
            Catch exc As Exception
                VBNetUtility.ErrHandlerRaise(exc, "")
            End Try
        End Sub
    End Class
End Namespace
