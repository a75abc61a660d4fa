' Builds the filter strings that file open and save dialogs take from a few shared extension
' names, and reads program settings from environment variables. Each filter is a run of
' description|pattern pairs, concatenated when the class is first initialised. EnvSettings reads
' each variable on first access and caches the raw text in a private shared field. It then either
' returns that text as a string or turns it into a Boolean. No property rereads its variable once
' the field holds a value, so after first use a setting stays fixed for the life of the process.
Imports System.IO

Public Class FileDialogFilters

    ''' <summary>
    ''' Extensions are stored without a leading dot because every filter below adds "*." itself;
    ''' writing ".rdx" here would give patterns like "*..rdx".
    ''' </summary>
    Public Shared PROCESS_FILE_EXTENSION As String = "rdx"
    Public Shared PROCESS_ZIPPED_FILE_EXTENSION As String = "rdz"
    Public Shared RDCLIP_FILE_EXTENSION As String = "rdclip"
    Public Shared WORKFLOW_FILE_EXTENSION As String = "rdw"

    ''' <summary>
    ''' Shared fields initialise in textual order, so this copy must stay below
    ''' PROCESS_FILE_EXTENSION. Placed above it, it would copy Nothing and the template filter would
    ''' read "(*.)|*.". It copies once, so reassigning PROCESS_FILE_EXTENSION later does not change
    ''' it.
    ''' </summary>
    Private Shared ReadOnly PROCESS_TEMPLATE_FILE_EXTENSION As String = PROCESS_FILE_EXTENSION

    ''' <summary>
    ''' Filter strings are built once, when the class is first initialised. Reassigning an extension
    ''' field afterwards does not change them. The format is description|pattern pairs, with ';'
    ''' joining patterns within one pair. Result: "GardeFen Process File (*.rdx;*.rdz)|*.rdx;*.rdz".
    ''' </summary>
    Public Shared PROCESS_FILES As String = "GardeFen Process File (*." & PROCESS_FILE_EXTENSION & ";*." & PROCESS_ZIPPED_FILE_EXTENSION & ")|*." & PROCESS_FILE_EXTENSION & ";*." & PROCESS_ZIPPED_FILE_EXTENSION

    ''' <summary>
    ''' Two entries, so a dialog's 1-based FilterIndex 1 selects .rdx and 2 selects .rdz. With the
    ''' current values this is "GardeFen Process File (*.rdx)|*.rdx|GardeFen Zipped Process File
    ''' (*.rdz)|*.rdz".
    ''' </summary>
    Public Shared PROCESS_FILES_SAVE As String = "GardeFen Process File (*." & PROCESS_FILE_EXTENSION & ")|*." & PROCESS_FILE_EXTENSION & _
                                                   "|GardeFen Zipped Process File (*." & PROCESS_ZIPPED_FILE_EXTENSION & ")|*." & PROCESS_ZIPPED_FILE_EXTENSION

    ''' <summary>
    ''' Offers process files and Access .mdb databases as two separate entries: "GardeFen Process
    ''' File (*.rdx)|*.rdx|Data Dictionary Database (*.mdb)|*.mdb".
    ''' </summary>
    Public Shared PROCESS_DATADICTIONARY As String = "GardeFen Process File (*." & PROCESS_FILE_EXTENSION & ")|*." & PROCESS_FILE_EXTENSION & _
                                                  "|Data Dictionary Database (*.mdb)|*.mdb"

    ''' <summary>
    ''' Templates share the process extension, so this gives "GardeFen Template Process File
    ''' (*.rdx)|*.rdx" and matches the same files as the first process entry.
    ''' </summary>
    Public Shared TEMPLATE_PROCESS_FILES As String = "GardeFen Template Process File (*." & PROCESS_TEMPLATE_FILE_EXTENSION & ")|*." & PROCESS_TEMPLATE_FILE_EXTENSION


    ''' <summary>
    ''' Five entries make ten '|'-separated parts. The count must stay even, or description and
    ''' pattern would swap for every entry after the error. The last entry matches any file.
    ''' </summary>
    Public Shared IMAGE_FILES As String = "GIF (*.GIF)|*.GIF|JPG (*.JPG)|*.JPG|BMP (*.BMP)|*.BMP|PNG (*.PNG)|*.PNG|All Files (*.*)|*.*"

    ''' <summary>
    ''' Opening accepts .rdclip and .xml in one entry, while RDCLIP_FILES_SAVE below offers only
    ''' .rdclip. A file saved through the dialog therefore always gets the .rdclip pattern.
    ''' </summary>
    Public Shared RDCLIP_FILES As String = "GardeFen clipboard file (*." & RDCLIP_FILE_EXTENSION & ";*.xml)|*." & RDCLIP_FILE_EXTENSION & ";*.xml"

    Public Shared RDCLIP_FILES_SAVE As String = "GardeFen clipboard file (*." & RDCLIP_FILE_EXTENSION & ")|*." & RDCLIP_FILE_EXTENSION

    ''' <summary>
    ''' Only the .xls pattern is listed, so a workbook ending in .xlsx is hidden by this filter.
    ''' </summary>
    Public Shared CONDTABLE_INCLUDE_FILES As String = "Excel file for condition table (*.xls)|*.xls"

    Public Shared STATEMACHINE_FILES As String = "GardeFen StateMachine Definition (*.txt)|*.txt"

    ''' <summary>
    ''' Three entries. The first entry equals PROCESS_FILES, and the other two add spreadsheet/CSV
    ''' type definitions and .rdt files.
    ''' </summary>
    Public Shared INCLUDE_TYPE_FILES As String = "GardeFen Process File (*." & PROCESS_FILE_EXTENSION & ";*." & PROCESS_ZIPPED_FILE_EXTENSION & ")|*." & PROCESS_FILE_EXTENSION & ";*." & PROCESS_ZIPPED_FILE_EXTENSION & _
                                                            "|Excel Type Definition File (*.xls;*.csv))|*.xls;*.csv" & _
                                                            "|Project Workflow Types (*.rdt)|*.rdt"


End Class

''' <summary>
''' Environment settings RD
''' </summary>
Public Class EnvSettings

    ''' <summary>
    ''' enable direct saveas2004
    ''' </summary>
    Public Shared ReadOnly Property RD_SAVEAS2004() As Boolean
        Get
            ' The first read fetches the variable. An unset variable becomes String.Empty, so the
            ' field is never Nothing again and the environment is not queried on later reads.
            If RD_SAVEAS2004_Value Is Nothing Then
                RD_SAVEAS2004_Value = Environment.GetEnvironmentVariable(Envir.RD_SAVEAS2004)
                If RD_SAVEAS2004_Value Is Nothing Then RD_SAVEAS2004_Value = String.Empty
            End If

            If RD_SAVEAS2004_Value Is Nothing Then Return False


            ' The text is lowercased with the invariant culture before comparison, so "FALSE" and
            ' "No" count as off. There is no trimming, so " no" (with a leading space) counts as
            ' on.
            Dim str As String = RD_SAVEAS2004_Value.ToLowerInvariant

            ' Only "", "0", "no" and "false" give False. Any other text, for example "1", "yes" or
            ' "off", gives True.
            If str = "" OrElse str = "0" OrElse str = "no" OrElse str = "false" Then Return False Else Return True


        End Get

    End Property

    ''' <summary>
    ''' Nothing means the variable has not been read yet, and String.Empty means it was read and
    ''' unset. The same two states apply to every backing field in this class.
    ''' </summary>
    Private Shared RD_SAVEAS2004_Value As String

    ''' <summary>
    ''' enable direct saveas2006
    ''' </summary>
    Public Shared ReadOnly Property RD_SAVEAS2006() As Boolean
        Get
            ' This property and the SAVEAS properties that follow repeat the read-once, cache and
            ' parse steps of RD_SAVEAS2004, each with its own variable and backing field.
            If RD_SAVEAS2006_Value Is Nothing Then
                RD_SAVEAS2006_Value = Environment.GetEnvironmentVariable(Envir.RD_SAVEAS2006)
                If RD_SAVEAS2006_Value Is Nothing Then RD_SAVEAS2006_Value = String.Empty
            End If

            If RD_SAVEAS2006_Value Is Nothing Then Return False


            Dim str As String = RD_SAVEAS2006_Value.ToLowerInvariant

            If str = "" OrElse str = "0" OrElse str = "no" OrElse str = "false" Then Return False Else Return True


        End Get

    End Property

    Private Shared RD_SAVEAS2006_Value As String


    ''' <summary>
    ''' enable direct saveas2008
    ''' </summary>
    Public Shared ReadOnly Property RD_SAVEAS2008() As Boolean
        Get
            If RD_SAVEAS2008_Value Is Nothing Then
                RD_SAVEAS2008_Value = Environment.GetEnvironmentVariable(Envir.RD_SAVEAS2008)
                If RD_SAVEAS2008_Value Is Nothing Then RD_SAVEAS2008_Value = String.Empty
            End If

            If RD_SAVEAS2008_Value Is Nothing Then Return False


            Dim str As String = RD_SAVEAS2008_Value.ToLowerInvariant

            If str = "" OrElse str = "0" OrElse str = "no" OrElse str = "false" Then Return False Else Return True


        End Get

    End Property

    Private Shared RD_SAVEAS2008_Value As String


    ''' <summary>
    ''' enable direct saveas2011
    ''' </summary>
    Public Shared ReadOnly Property RD_SAVEAS2011() As Boolean
        Get
            If RD_SAVEAS2011_Value Is Nothing Then
                RD_SAVEAS2011_Value = Environment.GetEnvironmentVariable(Envir.RD_SAVEAS2011)
                If RD_SAVEAS2011_Value Is Nothing Then RD_SAVEAS2011_Value = String.Empty
            End If

            If RD_SAVEAS2011_Value Is Nothing Then Return False


            Dim str As String = RD_SAVEAS2011_Value.ToLowerInvariant

            If str = "" OrElse str = "0" OrElse str = "no" OrElse str = "false" Then Return False Else Return True


        End Get

    End Property

    Private Shared RD_SAVEAS2011_Value As String

    ''' <summary>
    ''' enable direct saveas2014
    ''' </summary>
    Public Shared ReadOnly Property RD_SAVEAS2014() As Boolean
        Get
            If RD_SAVEAS2014_Value Is Nothing Then
                RD_SAVEAS2014_Value = Environment.GetEnvironmentVariable(Envir.RD_SAVEAS2014)
                If RD_SAVEAS2014_Value Is Nothing Then RD_SAVEAS2014_Value = String.Empty
            End If

            If RD_SAVEAS2014_Value Is Nothing Then Return False


            Dim str As String = RD_SAVEAS2014_Value.ToLowerInvariant

            If str = "" OrElse str = "0" OrElse str = "no" OrElse str = "false" Then Return False Else Return True


        End Get

    End Property

    Private Shared RD_SAVEAS2014_Value As String

    ''' <summary>
    ''' allow dev_mode output message in studio
    ''' </summary>
    Public Shared ReadOnly Property RD_DEV_MODE() As Boolean
        Get
            ' Same steps as the SAVEAS properties. An unset variable or one set to "0" leaves dev
            ' mode off.
            If RD_DEV_MODE_Value Is Nothing Then
                RD_DEV_MODE_Value = Environment.GetEnvironmentVariable(Envir.RD_DEV_MODE)
                If RD_DEV_MODE_Value Is Nothing Then RD_DEV_MODE_Value = String.Empty
            End If

            If RD_DEV_MODE_Value Is Nothing Then Return False

            Dim str As String = RD_DEV_MODE_Value.ToLowerInvariant

            If str = "" OrElse str = "0" OrElse str = "no" OrElse str = "false" Then Return False Else Return True


        End Get

    End Property

    Private Shared RD_DEV_MODE_Value As String


    ''' <summary>
    ''' sta mode
    ''' </summary>
    Public Shared ReadOnly Property RD_STA_MODE() As Boolean
        Get
            If RD_STA_MODE_Value Is Nothing Then
                RD_STA_MODE_Value = Environment.GetEnvironmentVariable(Envir.RD_STA_MODE)
                If RD_STA_MODE_Value Is Nothing Then RD_STA_MODE_Value = String.Empty
            End If

            If RD_STA_MODE_Value Is Nothing Then Return False

            Dim str As String = RD_STA_MODE_Value.ToLowerInvariant

            If str = "" OrElse str = "0" OrElse str = "no" OrElse str = "false" Then Return False Else Return True


        End Get

    End Property

    Private Shared RD_STA_MODE_Value As String


    ''' <summary>
    ''' allow memory tool
    ''' </summary>
    Public Shared ReadOnly Property RD_DEBUG_MEM() As Boolean
        Get
            If RD_DEBUG_MEM_Value Is Nothing Then
                ' This reads the variable named by Envir.RD_DEBUG rather than one of its own, so
                ' the memory tool is switched by a tag inside that shared setting.
                RD_DEBUG_MEM_Value = Environment.GetEnvironmentVariable(Envir.RD_DEBUG)
                If RD_DEBUG_MEM_Value Is Nothing Then RD_DEBUG_MEM_Value = String.Empty
            End If

            If RD_DEBUG_MEM_Value Is Nothing Then Return False

            ' When the utility finds no MEM tag, the getter reaches End Get without a Return, and
            ' Visual Basic then yields the Boolean default, False.
            If GardeFen.VisualBasic.Utility.VBNetUtility.IsTagInString(RD_DEBUG_MEM_Value, "MEM") Then Return True


        End Get

    End Property

    Private Shared RD_DEBUG_MEM_Value As String

    ''' <summary>
    ''' enable alternative search path for newer framerwork
    ''' </summary>
    Public Shared ReadOnly Property RD_SEARCHPATH() As String
        Get
            If RD_SEARCHPATH_Value Is Nothing Then
                RD_SEARCHPATH_Value = Environment.GetEnvironmentVariable(Envir.RD_SEARCHPATH)
                If RD_SEARCHPATH_Value Is Nothing Then RD_SEARCHPATH_Value = String.Empty
            End If

            ' String settings are returned as read, with no trimming or case change. An unset
            ' variable yields "".
            If RD_SEARCHPATH_Value Is Nothing Then Return "" Else Return RD_SEARCHPATH_Value

        End Get

    End Property

    Private Shared RD_SEARCHPATH_Value As String


    ''' <summary>
    ''' enable alternative extension path for newer framerwork
    ''' </summary>
    Public Shared ReadOnly Property RD_EXTENSIONSPATH() As String
        Get
            If RD_EXTENSIONSPATH_Value Is Nothing Then
                RD_EXTENSIONSPATH_Value = Environment.GetEnvironmentVariable(Envir.RD_EXTENSIONSPATH)
                If RD_EXTENSIONSPATH_Value Is Nothing Then RD_EXTENSIONSPATH_Value = String.Empty
            End If

            ' Returned unchanged from the cached text. No check is made here that the value is an
            ' existing path.
            If RD_EXTENSIONSPATH_Value Is Nothing Then Return "" Else Return RD_EXTENSIONSPATH_Value

        End Get

    End Property

    Private Shared RD_EXTENSIONSPATH_Value As String


    ''' <summary>
    ''' External libs hidden folders
    ''' </summary>
    Public Shared ReadOnly Property RD_HIDDENLIBS() As String
        Get
            If RD_HIDDENLIBS_Value Is Nothing Then
                RD_HIDDENLIBS_Value = Environment.GetEnvironmentVariable(Envir.RD_HIDDENLIBS)
                If RD_HIDDENLIBS_Value Is Nothing Then RD_HIDDENLIBS_Value = String.Empty
            End If

            ' Returned exactly as the variable holds it. Any splitting into separate folder
            ' entries is left to the caller.
            If RD_HIDDENLIBS_Value Is Nothing Then Return "" Else Return RD_HIDDENLIBS_Value

        End Get

    End Property

    Private Shared RD_HIDDENLIBS_Value As String


    ''' <summary>
    ''' sta mode libs
    ''' </summary>
    Public Shared ReadOnly Property RD_STAMODELIBS() As String
        Get
            If RD_STAMODELIBS_Value Is Nothing Then
                RD_STAMODELIBS_Value = Environment.GetEnvironmentVariable(Envir.RD_STAMODELIBS)
                If RD_STAMODELIBS_Value Is Nothing Then RD_STAMODELIBS_Value = String.Empty
            End If

            If RD_STAMODELIBS_Value Is Nothing Then Return "" Else Return RD_STAMODELIBS_Value

        End Get

    End Property

    Private Shared RD_STAMODELIBS_Value As String

    ''' <summary>
    ''' unlock secret actions
    ''' </summary>
    Public Shared ReadOnly Property RD_ACTIONS_KEY() As String
        Get
            If RD_ACTIONS_KEY_Value Is Nothing Then
                RD_ACTIONS_KEY_Value = Environment.GetEnvironmentVariable(Envir.RD_ACTIONS_KEY)
                If RD_ACTIONS_KEY_Value Is Nothing Then RD_ACTIONS_KEY_Value = String.Empty
            End If

            If RD_ACTIONS_KEY_Value Is Nothing Then Return "" Else Return RD_ACTIONS_KEY_Value

        End Get

    End Property

    Private Shared RD_ACTIONS_KEY_Value As String

    ''' <summary>
    ''' culture override
    ''' </summary>
    Public Shared ReadOnly Property RD_CULTURE_OVERRIDE() As String
        Get
            If RD_CULTURE_OVERRIDE_Value Is Nothing Then
                ' The raw text is returned with no check that it names a valid culture; "" when
                ' the variable is unset.
                RD_CULTURE_OVERRIDE_Value = Environment.GetEnvironmentVariable(Envir.RD_CULTURE_OVERRIDE)
                If RD_CULTURE_OVERRIDE_Value Is Nothing Then RD_CULTURE_OVERRIDE_Value = String.Empty
            End If

            If RD_CULTURE_OVERRIDE_Value Is Nothing Then Return "" Else Return RD_CULTURE_OVERRIDE_Value

        End Get

    End Property

    Private Shared RD_CULTURE_OVERRIDE_Value As String

End Class
