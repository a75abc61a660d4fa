' Generates documents in sequence, either category by category from a list of category IDs or from
' a flat document array, and reports progress through the I_MainSubProcess events. Only documents
' with status OK are generated, and ManagedFileMan.MultiGenMode is switched on for every document
' except the last and reset afterwards. An upload error flagged as abort ends the whole run. Other
' exceptions are only reported through ErrorOccurred, and m_abort is checked after each document.
Imports BRIDAVEX.Base
Imports BRIDAVEX.Document
Imports BRIDAVEX.Utilities.Importing

Namespace Generating

    Friend Class GeneratorVis
        Implements Importing.I_MainSubProcess

        Public Event AbortEnable As I_MainSubProcess.AbortEnableEventHandler Implements I_MainSubProcess.AbortEnable
        Public Event ErrorOccurred As I_MainSubProcess.ErrorOccurredEventHandler Implements I_MainSubProcess.ErrorOccurred
        Public Event MainCountChange As I_MainSubProcess.MainCountChangeEventHandler Implements I_MainSubProcess.MainCountChange
        Public Event MainItemChange As I_MainSubProcess.MainItemChangeEventHandler Implements I_MainSubProcess.MainItemChange
        Public Event SubCountChange As I_MainSubProcess.SubCountChangeEventHandler Implements I_MainSubProcess.SubCountChange
        Public Event SubItemChange As I_MainSubProcess.SubItemChangeEventHandler Implements I_MainSubProcess.SubItemChange
        Public Event SubItemTextChange As I_MainSubProcess.SubItemTextChangeEventHandler Implements I_MainSubProcess.SubItemTextChange

        Public Event DocGenerated(ByVal sFile As String)
        ''' <summary>
        ''' Stop request read after each document; when True, both generate methods stop before the
        ''' next document.
        ''' </summary>
        Private m_abort As Boolean


        ''' <summary>
        ''' Main progress counts categories and sub progress counts the documents of the current
        ''' category; docCounter restarts at 1 for each category.
        ''' </summary>
        Public Sub GenerateCats(ByVal iCats As CatListID, Optional cm As BRIDAVEX.Base.Cad.CADClient = Nothing)


            Dim stdDoc As StdDocument
            Dim Cat As Category
            Dim catCounter As Integer = 1
            Dim docCounter As Integer = 1

            Threading.Thread.Sleep(150)
            'NOTE: paneMAX achtet automatisch auf Max Wert
            RaiseEvent SubCountChange(0)
            RaiseEvent MainCountChange(iCats.Count)
            Application.DoEvents()
            For Each intCatID As Integer In iCats
                Cat = New Category
                Cat.DB_Load(intCatID)

                docCounter = 1

                RaiseEvent MainItemChange(Cat.Specification, catCounter)

                RaiseEvent SubCountChange(Cat.Count)

                For Each de As DictionaryEntry In Cat
                    stdDoc = CType(de.Value, StdDocument)
                    RaiseEvent SubItemChange(stdDoc.PartName, docCounter)
                    If stdDoc.StatusID = STATUS.OK Then
                        ' Multi-generation mode is on for every document but the last of the
                        ' category: with 3 documents, the first two run with it True and the third
                        ' runs with it False.
                        If docCounter < Cat.Count Then
                            ManagedFileMan.MultiGenMode = True
                        End If
                        Try
                            stdDoc.Generate(SharedLogBase.lm, False, cm)
                        Catch wuex As WebUploadException
                            RaiseEvent ErrorOccurred(stdDoc.DisplayPath, wuex.Message)
                            ' An abort-flagged upload error ends the whole run at once. The
                            ' category is disposed first, and DocGenerated is not raised for this
                            ' document.
                            If wuex.abort Then
                                Try
                                    Cat.Dispose()
                                Catch : End Try
                                Return
                            End If
                        Catch ex As Exception
                            RaiseEvent ErrorOccurred(stdDoc.DisplayPath, ex.Message)
                        Finally
                            ' Runs even on the Return above, so the mode never stays on after this
                            ' method exits.
                            ManagedFileMan.MultiGenMode = False
                        End Try
                    End If

                    RaiseEvent AbortEnable(m_abort)

                    If m_abort Then Exit For
                    docCounter += 1
                    ' Raised for every document reached without an abort, including documents
                    ' skipped because their status is not OK.
                    RaiseEvent DocGenerated(stdDoc.DisplayPath)
                Next

                catCounter += 1
                Try
                    Cat.Dispose()
                Catch : End Try
                Cat = Nothing
                RaiseEvent AbortEnable(m_abort)
                ' The inner Exit For only leaves the document loop; this check also stops the
                ' category loop.
                If m_abort Then Exit For
            Next


            stdDoc = Nothing

        End Sub

        Public Sub Generate(ByVal Docs As DBDocArray, Optional cm As BRIDAVEX.Base.Cad.CADClient = Nothing)

            Threading.Thread.Sleep(150)

            Dim stdDoc As StdDocument


            Dim iCounter As Integer = 1

            RaiseEvent MainCountChange(Docs.Count)


            ' Each call gets a fresh in-memory log with bCriticalMessageBox enabled, instead of
            ' the shared SharedLogBase.lm used by GenerateCats.
            Dim logMan As New MemoryLogMan
            logMan.bCriticalMessageBox = True

            For Each de As DictionaryEntry In Docs
                stdDoc = CType(de.Value, StdDocument)
                RaiseEvent MainItemChange(stdDoc.PartName, iCounter)
                If stdDoc.StatusID = STATUS.OK Then
                    ' Same rule as in GenerateCats: multi-generation mode applies to all but the
                    ' last document in Docs.
                    If iCounter < Docs.Count Then
                        ManagedFileMan.MultiGenMode = True
                    End If
                    Try
                        stdDoc.Generate(logMan, False, cm)
                    Catch wuex As WebUploadException
                        RaiseEvent ErrorOccurred(stdDoc.DisplayPath, wuex.Message)
                        If wuex.abort Then
                            Return
                        End If
                    Catch ex As Exception
                        RaiseEvent ErrorOccurred(stdDoc.DisplayPath, ex.Message)
                    Finally
                        ManagedFileMan.MultiGenMode = False
                    End Try
                End If
                RaiseEvent AbortEnable(m_abort)
                If m_abort Then Return
                iCounter += 1
                ' Unlike GenerateCats, this event passes the document's FilePath rather than its
                ' DisplayPath.
                RaiseEvent DocGenerated(stdDoc.FilePath)
            Next

        End Sub

    End Class
End Namespace
