/*
 * Compares two draft files through a DrawingCompareManager and shows the result in three linked
 * ImageBox previews and an information panel. The user picks each file through the host
 * application's open dialog and chooses a sheet for each. Compare then asks the manager to render
 * both sheets and a difference image. The returned ImageWrapper lets the difference be recoloured
 * later without comparing again. Pan, zoom and zoom-area modes are shared flags pushed to all
 * three previews, set by toolbar buttons or by holding Shift, Ctrl or Alt. A saved comparison is
 * three .bmp files sharing a base name, with the display colours stored in pixels of the
 * difference image, and window placement and resolution persist under a per-user registry key.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;

namespace DrawingCompare
{
    public partial class DrawingCompareForm : Form
    {
        //==============================================================================
        #region Constants
        //==============================================================================
        private const string DEFAULT_DFT_FILE_EXTENSION = ".dft";
        /// <summary>
        /// Extension for the three saved comparison images; the save handler, the open-dialog
        /// filter and the reopen check all append it, so names written by btn_Save_Click match the
        /// names btn_OpenExistingComparison_Click rebuilds.
        /// </summary>
        private const string DEFAULT_IMAGE_EXTENSION = ".bmp";

        /// <summary>
        /// Extra pixels added to each tooltip's width and height in toolTip_Popup; toolTip_Draw
        /// offsets the text by this value to the right and by half of it (5) downward.
        /// </summary>
        private const int TOOLTIP_PADDING = 10;
        #endregion Constants

        //==============================================================================
        #region Private Fields
        //==============================================================================
        private bool m_dontRunSheetSelectionHandler = false;

        /// <summary>
        /// Stays true until the first user sheet pick passes the guard in
        /// cmb_FileSheets_SelectedValueChanged; only that pick is mirrored to the other combo. The
        /// flag above it suppresses mirroring while combos are bound or set from code.
        /// </summary>
        private bool m_firstTimeDiffSheetsSelected = true;

        /// <summary>
        /// These mirror the mode flags last pushed to the three previews; the toolbar click
        /// handlers read them to decide whether a click turns a mode off or switches to it
        /// exclusively.
        /// </summary>
        private bool m_zoomEnabled = false;
        private bool m_panEnabled = false;
        private bool m_zoomAreaEnabled = false;

        /// <summary>
        /// Set when writeErrorMessage draws into a preview; the next view-mode change then clears
        /// all images and hides the info labels before switching layout, and a browse or
        /// saved-comparison load resets it.
        /// </summary>
        private bool m_isErrorMessageEnabled = false;

        /// <summary>
        /// Host application object used for the open-file dialog, the registry path, the version
        /// text and the help window handle; it is also handed to the manager.
        /// </summary>
        private SolidEdge.Framework.Interop.Application m_application;

        /// <summary>
        /// Holds the per-file data (paths, sheet names, sizes, dates, versions) and performs the
        /// comparison; the form reads its properties to fill the info panel and to reject picking
        /// the same file twice.
        /// </summary>
        private DrawingCompareManager m_drawingCompareManager;

        /// <summary>
        /// Source for recolouring the difference image; null until a comparison succeeds or a saved
        /// one loads, and updateDifferenceImage does nothing while it is null.
        /// </summary>
        private ImageWrapper m_differenceImageWrapper;
        #endregion Private Fields

        //==============================================================================
        #region Public Fields
        //==============================================================================
        public string m_HKCUPath;
        #endregion Public Fields

        //==============================================================================
        #region Inner Classes
        //==============================================================================
        #endregion

        //==============================================================================
        #region Constructors
        //==============================================================================
        public DrawingCompareForm(SolidEdge.Framework.Interop.Application application)
        {
            // Stored before Initialize, which builds the manager from it and reads its registry
            // path.
            m_application = application;

            Initialize();
        }
        #endregion Constructors

        //==============================================================================
        #region Private Methods
        //==============================================================================

        private void Initialize()
        {
            // Designer setup must run first because every later step touches the controls it
            // creates.
            InitializeComponent();

            m_drawingCompareManager = new DrawingCompareManager(m_application);

            // Each box prepares its drawing buffer before anything is drawn into it; the
            // information box is included because writeErrorMessage can draw an error there.
            imageBox_DifferencePreview.UpdateBuffer();
            imageBox_FirstFilePreview.UpdateBuffer();
            imageBox_SecondFilePreview.UpdateBuffer();
            imageBox_Information.UpdateBuffer();

            // All three previews share one handler, which replays the manipulation on the other
            // boxes so pan and zoom stay in step.
            imageBox_DifferencePreview.ImageManipulation += new EventHandler<ImageManipulationEventArgs>(imageBox_ImageManipulation);
            imageBox_FirstFilePreview.ImageManipulation += new EventHandler<ImageManipulationEventArgs>(imageBox_ImageManipulation);
            imageBox_SecondFilePreview.ImageManipulation += new EventHandler<ImageManipulationEventArgs>(imageBox_ImageManipulation);

            // Area selection is forwarded the same way, but imageBox_AreaSelecting acts only while
            // all views are shown.
            imageBox_DifferencePreview.AreaSelecting += new EventHandler<AreaSelectingEventArgs>(imageBox_AreaSelecting);
            imageBox_FirstFilePreview.AreaSelecting += new EventHandler<AreaSelectingEventArgs>(imageBox_AreaSelecting);
            imageBox_SecondFilePreview.AreaSelecting += new EventHandler<AreaSelectingEventArgs>(imageBox_AreaSelecting);

            // The info labels start hidden on a Control-coloured panel until a comparison fills
            // them.
            changeInfoPanelState(false);

            // The colour handlers redraw only once the difference box holds an image, so choosing
            // the defaults here paints nothing.
            setDefaultColors();

            try
            {
                // SE run path
                m_HKCUPath = m_application.RegistryPath;

                // location of the files and variables
                m_HKCUPath = "HKEY_CURRENT_USER\\" + m_HKCUPath + "\\" + "DrawingCompare";
            }
            catch (Exception) // SE is 2019 or older
            {
                string strSEversion = m_application.Version;
                // Fallback when reading RegistryPath throws: the major version is the text before
                // the first dot of Version, so "a.b.c" gives "a"; a version string without a dot
                // makes Substring throw out of this catch.
                string strSEnum = strSEversion.Substring(0, strSEversion.IndexOf('.'));

                // location of the files and variables
                m_HKCUPath = String.Format("HKEY_CURRENT_USER\\SOFTWARE\\Siemens\\Solid Edge\\Version {0}\\DrawingCompare", strSEnum);            
            }
        }

        /// <summary>
        /// Picks the starting colours by the strGreen, strBlue and strWhite resource texts for
        /// first file, second file and background.
        /// </summary>
        private void setDefaultColors()
        {
            cmb_FirstFileDisplayColor.Text = Properties.Resources.strGreen;
            cmb_SecondFileDisplayColor.Text = Properties.Resources.strBlue;
            cmb_Background.Text = Properties.Resources.strWhite;
        }

        /// <summary>
        /// Binds the combo to the manager's sheet-name list for whichever side the combo belongs
        /// to; any other combo is left unchanged. Binding fires SelectedValueChanged, so the caller
        /// raises m_dontRunSheetSelectionHandler around this call to skip the cross-combo sync.
        /// </summary>
        private void fillFileSheetsCmb(ComboBox cmb, string fileName)
        {            
            if (cmb == cmb_firstFileSheets)
            {
                cmb.DataSource = m_drawingCompareManager.GetFirstFileSheetNames();
            }
            else if (cmb == cmb_secondFileSheets)
            {
                cmb.DataSource = m_drawingCompareManager.GetSecondFileSheetNames();
            }
        }

        /// <summary>
        /// Re-fits the three preview images to their current control sizes after a layout change or
        /// when a window resize ends; the information box is not included.
        /// </summary>
        private void resizeImageControls()
        {
            imageBox_DifferencePreview.ResizeImage();
            imageBox_FirstFilePreview.ResizeImage();
            imageBox_SecondFilePreview.ResizeImage();
        }

        /// <summary>
        /// Rebuilds the 2x2 grid: difference at column 0 row 0, information at column 1 row 0,
        /// first file at column 0 row 1, second file at column 1 row 1.
        /// </summary>
        private void showMultipleImages()
        {
            //Clear resizing layout if there is any
            pnl_PreviewLayout.BorderStyle = BorderStyle.None;
            // Clearing detaches whatever single view was shown. A control has one parent, so a
            // host moved into this panel by showImage or showInfoImage has left the grid, which
            // the Contains checks below detect.
            pnl_PreviewLayout.Controls.Clear();

            //return back controls to the table panel in initial order
            if (!tablePnl_MultipleImagesLayout.Controls.Contains(tablePnl_SecondFilePreviewLayout))
            {
                // Each host is put back in the same column and row the designer uses, so the grid
                // looks the same after any sequence of view changes.
                tablePnl_MultipleImagesLayout.Controls.Add(tablePnl_SecondFilePreviewLayout, 1, 1);
            }

            if (!tablePnl_MultipleImagesLayout.Controls.Contains(tablePnl_DiffPreviewImageLayout))
            {
                tablePnl_MultipleImagesLayout.Controls.Add(tablePnl_DiffPreviewImageLayout, 0, 0);
            }

            if (!tablePnl_MultipleImagesLayout.Controls.Contains(tablePnl_FirstFilePreviewLayout))
            {
                tablePnl_MultipleImagesLayout.Controls.Add(tablePnl_FirstFilePreviewLayout, 0, 1);
            }

            if (!tablePnl_MultipleImagesLayout.Controls.Contains(tablePnl_InfoPreviewLayout))
            {
                tablePnl_MultipleImagesLayout.Controls.Add(tablePnl_InfoPreviewLayout, 1, 0);
            }

            //Add Multiple Images layout into the preview layout
            pnl_PreviewLayout.Controls.Add(tablePnl_MultipleImagesLayout);

            //resize images in case image size has been changed
            resizeImageControls();
        }

        /// <summary>
        /// The three single-view helpers each hand their preview box to showImage.
        /// </summary>
        private void showFirstFileImage()
        {
            showImage(imageBox_FirstFilePreview);
        }

        private void showSecondFileImage()
        {
            showImage(imageBox_SecondFilePreview);
        }

        private void showDifferenceImage()
        {
            showImage(imageBox_DifferencePreview);
        }

        /// <summary>
        /// Shows only the information panel by moving its host layout out of the grid;
        /// showMultipleImages later returns it to column 1 row 0.
        /// </summary>
        private void showInfoImage()
        {
            tablePnl_MultipleImagesLayout.CellBorderStyle = TableLayoutPanelCellBorderStyle.None;

            pnl_PreviewLayout.Controls.Clear();
            pnl_PreviewLayout.Controls.Add(tablePnl_InfoPreviewLayout);
        }

        /// <summary>
        /// Moves the box's parent layout into the preview panel alone and re-fits the image to the
        /// larger area.
        /// </summary>
        private void showImage(ImageBox control)
        {
            tablePnl_MultipleImagesLayout.CellBorderStyle = TableLayoutPanelCellBorderStyle.None;

            //Clear preview layout and add out image holder
            pnl_PreviewLayout.Controls.Clear();
            // control.Parent is the per-preview TableLayoutPanel, so the title label above the
            // image moves with it.
            pnl_PreviewLayout.Controls.Add(control.Parent);

            //Resize image to make it fit to the holder
            control.ResizeImage();
        }

        /// <summary>
        /// Set Compare Button State to Actual state
        /// </summary>
        private void setActualCompareButtonState()
        {
            // Compare is enabled only when isReady reports both files chosen and both sheet combos
            // enabled.
            btn_Compare.Enabled = isReady();
        }

        /// <summary>
        /// true shows the seven result labels on a Window-coloured panel; false hides them and
        /// returns to the Control colour. Refresh repaints the panel at once instead of waiting for
        /// the next paint message.
        /// </summary>
        private void changeInfoPanelState(bool state)
        {
            lbl_File1Version.Visible = state;
            lbl_File2Version.Visible = state;
            lbl_File1Size.Visible = state;
            lbl_File2Size.Visible = state;
            lbl_File1LastSaved.Visible = state;
            lbl_File2LastSaved.Visible = state;
            lbl_DifferentPixels.Visible = state;


            infoPanel.BackColor = state ? SystemColors.Window : SystemColors.Control;
            infoPanel.Refresh();
        }

        /// <summary>
        /// Fill Comparison Results Information
        /// </summary>
        private void fillInformation(float diffPercent)
        {
            // "dd/M/yyyy" pads the day but not the month, so the 5th day of the 3rd month prints
            // as 05/3/ followed by the four-digit year; "/" becomes the current culture's date
            // separator.
            lbl_File1LastSaved.Text = Properties.Resources.file1LastSavedPrefix + m_drawingCompareManager.FirstFileSavedDate.ToString("dd/M/yyyy");
            lbl_File2LastSaved.Text = Properties.Resources.file2LastSavedPrefix + m_drawingCompareManager.SecondFileSavedDate.ToString("dd/M/yyyy");

            // Sizes are printed exactly as the manager returns them, followed by the unit resource
            // text.
            lbl_File1Size.Text = Properties.Resources.file1SizePrefix + m_drawingCompareManager.FirstFileSize.ToString() + Properties.Resources.fileSizeMeasurementUnits;
            lbl_File2Size.Text = Properties.Resources.file2SizePrefix + m_drawingCompareManager.SecondFileSize.ToString() + Properties.Resources.fileSizeMeasurementUnits;

            lbl_File1Version.Text = Properties.Resources.file1VersionPrefix + m_drawingCompareManager.FirstFileVersion;
            lbl_File2Version.Text = Properties.Resources.file2VersionPrefix + m_drawingCompareManager.SecondFileVersion;

            // "n2" rounds to two decimals with culture separators, so 12.3456 shows as 12.35%; the
            // value is printed as given, not multiplied by 100.
            lbl_DifferentPixels.Text = Properties.Resources.differentPixelsPrefix + diffPercent.ToString("n2") + "%";
        }

        /// <summary>
        /// Clear Comparison Results Information
        /// </summary>
        private void clearInformation()
        {
            // Empties the same seven labels that fillInformation writes.
            lbl_File1LastSaved.Text = string.Empty;
            lbl_File2LastSaved.Text = string.Empty;

            lbl_File1Size.Text = string.Empty;
            lbl_File2Size.Text = string.Empty;

            lbl_File1Version.Text = string.Empty;
            lbl_File2Version.Text = string.Empty;

            lbl_DifferentPixels.Text = string.Empty;
        }

        //Clear comparison data when at least one combobox value is not valid
        private void clearComparisonData(int? fileIndex = null)
        {
            // null clears both sides; 1 clears the first side and any other value clears the
            // second.
            if (fileIndex != null)
            {
                if (fileIndex == 1)
                {
                    clearFirstFileComparisonData();
                }
                else
                {
                    clearSecondFileComparisonData();
                }
            }
            else
            {
                clearFirstFileComparisonData();
                clearSecondFileComparisonData();
            }

            // Set after the clears: resetting a sheet combo's index fires the sheet handler, which
            // recomputes the button from isReady while the path is still present, so this line
            // forces the final state off.
            btn_Compare.Enabled = false;
        }

        private void clearFirstFileComparisonData()
        {
            // Changing the index fires cmb_FileSheets_SelectedValueChanged before the combo is
            // disabled and the path cleared.
            cmb_firstFileSheets.SelectedIndex = -1;
            cmb_firstFileSheets.Enabled = false;
            edt_FirstFileOpenPath.Text = string.Empty;

            // Drops the manager's first-file data, so the same-file test in
            // btn_FileOpenBrowse_Click no longer matches this path.
            m_drawingCompareManager.ClearFirstFileData();

        }

        private void clearSecondFileComparisonData()
        {
            cmb_secondFileSheets.SelectedIndex = -1;
            cmb_secondFileSheets.Enabled = false;
            edt_SecondFileOpenPath.Text = string.Empty;

            // Same as the first side: the manager forgets the second file's data and path.
            m_drawingCompareManager.ClearSecondFileData();
        }

        /// <summary>
        /// Delete Bitmap NULL images
        /// </summary>
        private void deleteImages()
        {
            // Each box releases its image; the information box is also undocked because
            // writeErrorMessage docks it to fill the panel for information-only errors.
            imageBox_DifferencePreview.DeleteImage();
            imageBox_FirstFilePreview.DeleteImage();
            imageBox_SecondFilePreview.DeleteImage();
            imageBox_Information.DeleteImage();

            imageBox_Information.Dock = DockStyle.None;
            changeInfoPanelState(false);
        }

        /// <summary>
        /// Encodes the current colours into the right-most column of the difference image so a
        /// reopened comparison can recover them: first file at the bottom pixel, second file one
        /// above, background two above. For an 800x600 image that is (799,599), (799,598) and
        /// (799,597). btn_OpenExistingComparison_Click reads the same positions, so both must
        /// change together, and the image must be at least 3 pixels tall or SetPixel throws.
        /// </summary>
        private void saveColorInBitmap()
        {
            // Each colour combo is expected to have a DropDownItem selected here.
            Color firstFileColor = (cmb_FirstFileDisplayColor.SelectedItem as DropDownItem).Color;
            Color secondFileColor = (cmb_SecondFileDisplayColor.SelectedItem as DropDownItem).Color;
            Color backgroundColor = (cmb_Background.SelectedItem as DropDownItem).Color;

            imageBox_DifferencePreview.UserImage.SetPixel(imageBox_DifferencePreview.UserImage.Width - 1, imageBox_DifferencePreview.UserImage.Height - 1, firstFileColor);
            imageBox_DifferencePreview.UserImage.SetPixel(imageBox_DifferencePreview.UserImage.Width - 1, imageBox_DifferencePreview.UserImage.Height - 2, secondFileColor);
            imageBox_DifferencePreview.UserImage.SetPixel(imageBox_DifferencePreview.UserImage.Width - 1, imageBox_DifferencePreview.UserImage.Height - 3, backgroundColor);
        }

        /// <summary>
        /// Draws the message into the box the current view mode shows, so the user sees it in any
        /// layout; all-views and differences-only both use the difference box, and only the
        /// all-views call passes false as the second argument.
        /// </summary>
        private void writeErrorMessage(string message)
        {
            m_isErrorMessageEnabled = true;

            if (cmb_ViewMode.Text == Properties.Resources.viewMode_AllViews)
            {
                imageBox_DifferencePreview.WriteErrorMessage(message, false);
            }
            else if (cmb_ViewMode.Text == Properties.Resources.viewMode_File1Only)
            {
                imageBox_FirstFilePreview.WriteErrorMessage(message, true);
            }
            else if (cmb_ViewMode.Text == Properties.Resources.viewMode_File2Only)
            {
                imageBox_SecondFilePreview.WriteErrorMessage(message, true);
            }
            else if (cmb_ViewMode.Text == Properties.Resources.viewMode_InformationOnly)
            {
                // Information mode: the info image box is docked to fill the panel, its buffer
                // rebuilt for that size and fitted before the text is drawn, then the panel
                // switches to its active colour; deleteImages undoes the docking.
                imageBox_Information.Dock = DockStyle.Fill;
                imageBox_Information.UpdateBuffer();
                imageBox_Information.Fit(true);

                imageBox_Information.WriteErrorMessage(message, true);

                changeInfoPanelState(true);
            }
            else if (cmb_ViewMode.Text == Properties.Resources.viewMode_DifferencesOnly)
            {
                imageBox_DifferencePreview.WriteErrorMessage(message, true);
            }
        }

        /// <summary>
        /// Rebuilds the difference picture from the wrapper with the current choices. Hiding a
        /// file's elements means drawing them in the background colour: with the first file
        /// unchecked on a white background, first-file pixels come out white and vanish.
        /// </summary>
        private void updateDifferenceImage()
        {
            if (m_differenceImageWrapper != null)
            {
                Color backgroundColor = (cmb_Background.SelectedItem as DropDownItem).Color;

                Color firstFileColor = chkBox_ShowFirstFileElements.Checked ? (cmb_FirstFileDisplayColor.SelectedItem as DropDownItem).Color : backgroundColor;
                Color secondFileColor = chkBox_ShowSecondFileElements.Checked ? (cmb_SecondFileDisplayColor.SelectedItem as DropDownItem).Color : backgroundColor;

                imageBox_DifferencePreview.SetImage(m_differenceImageWrapper.GetImage(firstFileColor, secondFileColor, backgroundColor), backgroundColor);
            }
        }


        /// <summary>
        /// True only when both path boxes hold text and both sheet combos are enabled; an empty
        /// path or a disabled combo on either side gives false. Whether a sheet is actually
        /// selected is not checked here.
        /// </summary>
        private bool isReady()
        {
            return !(string.IsNullOrEmpty(edt_FirstFileOpenPath.Text) ||
                     string.IsNullOrEmpty(edt_SecondFileOpenPath.Text) ||
                     !cmb_firstFileSheets.Enabled ||
                     !cmb_secondFileSheets.Enabled);
        }

        /// <summary>
        /// With a path the title reads "title - file name - sheet"; with no path, as after loading
        /// a saved comparison, it reads the title and the exComparisonOriginaFileTitel resource.
        /// </summary>
        private void setFirstFileTitle()
        {
            if (!string.IsNullOrEmpty(edt_FirstFileOpenPath.Text))
            {
                lbl_FirstFilePreview.Text = string.Format("{0} - {1} - {2}", Properties.Resources.firstFileTitle, edt_FirstFileOpenPath.Text, cmb_firstFileSheets.Text);
            }
            else
            {
                lbl_FirstFilePreview.Text = string.Format("{0} - {1}", Properties.Resources.firstFileTitle, Properties.Resources.exComparisonOriginaFileTitel);
            }
        }

        /// <summary>
        /// Same rule for the second side, with exComparisonNewFileTitel as the no-path text.
        /// </summary>
        private void setSecondFileTitle()
        {
            if (!string.IsNullOrEmpty(edt_SecondFileOpenPath.Text))
            {
                lbl_SecondFilePreview.Text = string.Format("{0} - {1} - {2}", Properties.Resources.secondFileTitle, edt_SecondFileOpenPath.Text, cmb_secondFileSheets.Text);
            }
            else
            {
                lbl_SecondFilePreview.Text = string.Format("{0} - {1}", Properties.Resources.secondFileTitle, Properties.Resources.exComparisonNewFileTitel);
            }
        }
        #endregion Private Methods

        //==============================================================================
        #region Protected Methods
        //==============================================================================
        #endregion Protected Methods

        //==============================================================================
        #region Public Methods
        //==============================================================================
        #endregion Public Methods

        //==============================================================================
        #region EventHandlers
        //==============================================================================
        void imageBox_ImageManipulation(object sender, ImageManipulationEventArgs e)
        {
            // Replays the change on every preview that does not hold focus, so a focused box never
            // applies a forwarded change on top of its own; pictureBox_Preview_MouseLeave moves
            // focus away, so a box the mouse has left receives forwarded changes again.
            if (!imageBox_DifferencePreview.Focused)
            {
                imageBox_DifferencePreview.ChangeImagePapameters(e);
            }

            if (!imageBox_FirstFilePreview.Focused)
            {
                imageBox_FirstFilePreview.ChangeImagePapameters(e);
            }

            if (!imageBox_SecondFilePreview.Focused)
            {
                imageBox_SecondFilePreview.ChangeImagePapameters(e);
            }
        }

        void imageBox_AreaSelecting(object sender, AreaSelectingEventArgs e)
        {
            // Mirrors the selection rectangle only in all-views mode, where the three boxes are
            // visible together; the box whose mouse is down is skipped.
            if (cmb_ViewMode.Text == Properties.Resources.viewMode_AllViews)
            {
                if (!imageBox_DifferencePreview.IsMouseDown)
                {
                    imageBox_DifferencePreview.SelectArea(e);
                }

                if (!imageBox_FirstFilePreview.IsMouseDown)
                {
                    imageBox_FirstFilePreview.SelectArea(e);
                }

                if (!imageBox_SecondFilePreview.IsMouseDown)
                {
                    imageBox_SecondFilePreview.SelectArea(e);
                }
            }
        }

        /// <summary>
        /// The three tool buttons are mutually exclusive: turning one on turns the other two modes
        /// off and unchecks their buttons, while clicking the active one only turns it off. Each
        /// CheckBox toggles its own Checked on click, so only the others are unchecked here.
        /// </summary>
        private void btn_ZoomArea_Click(object sender, EventArgs e)
        {
            if (m_zoomAreaEnabled)
            {
                changeZoomAreaState(false);
            }
            else
            {
                changeZoomAreaState(true);

                changePanState(false);
                btn_Pan.Checked = false;

                changeZoomState(false);
                btn_Zoom.Checked = false;
            }
        }

        /// <summary>
        /// Same exclusive switching as btn_ZoomArea_Click, for zoom.
        /// </summary>
        private void btn_Zoom_Click(object sender, EventArgs e)
        {
            if (m_zoomEnabled)
            {
                changeZoomState(false);
            }
            else
            {
                changeZoomState(true);

                changeZoomAreaState(false);
                btn_ZoomArea.Checked = false;

                changePanState(false);
                btn_Pan.Checked = false;
            }
        }

        /// <summary>
        /// Fits all three previews; a middle-button double-click on any preview does the same.
        /// </summary>
        private void btn_Fit_Click(object sender, EventArgs e)
        {
            fit();
        }

        /// <summary>
        /// Same exclusive switching as btn_ZoomArea_Click, for pan.
        /// </summary>
        private void btn_Pan_Click(object sender, EventArgs e)
        {
            if (m_panEnabled)
            {
                changePanState(false);
            }
            else
            {
                changePanState(true);

                changeZoomAreaState(false);
                btn_ZoomArea.Checked = false;

                changeZoomState(false);
                btn_Zoom.Checked = false;
            }
        }

        private void imageBox_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Middle)
            {
                fit();
            }
        }

        /// <summary>
        /// Holding a modifier turns its mode on for as long as it is held: Shift pans, Ctrl zooms,
        /// Alt zooms an area. The checks run in that order, so Shift plus Ctrl gives pan only. The
        /// form's KeyPreview lets these fire whichever child has focus, and the key code passed on
        /// may be the modifier itself or another key pressed with it.
        /// </summary>
        private void DrawingCompareForm_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Shift)
            {
                changePanState(true);

                setPressedKey(e.KeyCode);
            }
            else if (e.Control)
            {
                changeZoomState(true);

                setPressedKey(e.KeyCode);
            }
            else if (e.Alt)
            {
                changeZoomAreaState(true);

                setPressedKey(e.KeyCode);
            }
        }

        /// <summary>
        /// On release of a modifier the previews receive Keys.A as the pressed key, and the mode
        /// turns off unless its toolbar button is checked, so a mode chosen with the button
        /// outlives the held key. Keys.Menu is the Alt key.
        /// </summary>
        private void DrawingCompareForm_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.ShiftKey)
            {
                setPressedKey(Keys.A);

                if (!btn_Pan.Checked)
                {
                    changePanState(false);
                }
            }
            else if (e.KeyCode == Keys.ControlKey)
            {
                setPressedKey(Keys.A);

                if (!btn_Zoom.Checked)
                {
                    changeZoomState(false);
                }
            }
            else if (e.KeyCode == Keys.Menu)
            {
                setPressedKey(Keys.A);

                if (!btn_ZoomArea.Checked)
                {
                    changeZoomAreaState(false);
                }
            }
        }

        /// <summary>
        /// Each change*State method sets the form flag and the matching ImageBox property on all
        /// three previews together; the information box is never included.
        /// </summary>
        private void changePanState(bool state)
        {
            m_panEnabled = state;

            imageBox_DifferencePreview.IsPanEnabled = state;
            imageBox_FirstFilePreview.IsPanEnabled = state;
            imageBox_SecondFilePreview.IsPanEnabled = state;
        }

        private void changeZoomAreaState(bool state)
        {
            m_zoomAreaEnabled = state;

            imageBox_DifferencePreview.IsZoomAreaEnabled = state;
            imageBox_FirstFilePreview.IsZoomAreaEnabled = state;
            imageBox_SecondFilePreview.IsZoomAreaEnabled = state;
        }

        private void changeZoomState(bool state)
        {
            m_zoomEnabled = state;

            imageBox_DifferencePreview.IsZoomEnabled = state;
            imageBox_FirstFilePreview.IsZoomEnabled = state;
            imageBox_SecondFilePreview.IsZoomEnabled = state;
        }

        /// <summary>
        /// Only the three previews get the key; the information box is left out.
        /// </summary>
        private void setPressedKey(Keys key)
        {
            imageBox_DifferencePreview.PressedKey = key;
            imageBox_FirstFilePreview.PressedKey = key;
            imageBox_SecondFilePreview.PressedKey = key;
        }

        /// <summary>
        /// Each preview is fitted with Fit(false); writeErrorMessage uses Fit(true) for the
        /// information box.
        /// </summary>
        private void fit()
        {
            imageBox_DifferencePreview.Fit(false);
            imageBox_FirstFilePreview.Fit(false);
            imageBox_SecondFilePreview.Fit(false);
        }

        /// <summary>
        /// Runs once the designer layout is in place and before the window is first shown: the
        /// designer size becomes the minimum, wheel scrolling is swallowed on four drop-downs,
        /// dialog filters and view modes are filled, then stored position, size and resolution are
        /// applied.
        /// </summary>
        private void DrawingCompareForm_Load(object sender, EventArgs e)
        {
            // Required to make the scrollbar happen when we set MinimumSize.
            this.AutoScroll = true;
            // Set your minimum form size here.
            this.MinimumSize = new System.Drawing.Size(Size.Width, Size.Height);

            // One handler serves the view-mode combo and all three colour combos.
            cmb_ViewMode.MouseWheel += new MouseEventHandler(cmb_ViewMode_MouseWheel);
            cmb_FirstFileDisplayColor.MouseWheel += new MouseEventHandler(cmb_ViewMode_MouseWheel);
            cmb_SecondFileDisplayColor.MouseWheel += new MouseEventHandler(cmb_ViewMode_MouseWheel);
            cmb_Background.MouseWheel += new MouseEventHandler(cmb_ViewMode_MouseWheel);

            // init list of loaded documents
            m_drawingCompareManager.GetLoadedDocuments();

            // The open filter is the openResultsFilter resource followed by the diff suffix and
            // .bmp; btn_OpenExistingComparison_Click still accepts names carrying any of the three
            // suffixes.
            saveFileDialog.Filter = Properties.Resources.bmpFilesFilter;
            openFileDialogExComparison.Filter = Properties.Resources.openResultsFilter + Properties.Resources.saveDiffSufix + DEFAULT_IMAGE_EXTENSION;


            cmb_ViewMode.Items.Add(Properties.Resources.viewMode_AllViews);
            cmb_ViewMode.Items.Add(Properties.Resources.viewMode_DifferencesOnly);
            cmb_ViewMode.Items.Add(Properties.Resources.viewMode_File1Only);
            cmb_ViewMode.Items.Add(Properties.Resources.viewMode_File2Only);
            cmb_ViewMode.Items.Add(Properties.Resources.viewMode_InformationOnly);

            // Selecting index 0 fires cmb_ViewMode_SelectedIndexChanged, which builds the
            // all-views grid.
            cmb_ViewMode.SelectedIndex = 0;

            // getWindowPosition returns (0,0) when nothing is stored or the stored point lies
            // beyond the virtual screen.
            this.Location = getWindowPosition();
            // A stored size below the minimum (0x0 when nothing is stored) is raised to it.
            Size storedSize = getWindowSize();
            this.Size = new Size(Math.Max(storedSize.Width, MinimumSize.Width), Math.Max(storedSize.Height, MinimumSize.Height));

            // The track bar accepts 0 to 3 (designer Maximum 3); a stored value outside that range
            // makes the Value setter throw. btn_Compare_Click writes the value only from this
            // track bar.
            ResolutionTrackBar.Value = getResolution();
        }

        /// <summary>
        /// Releases the manager's documents and the static ColorBox locks, then stores the current
        /// location and size under m_HKCUPath for the next Load.
        /// </summary>
        private void DrawingCompareForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            m_drawingCompareManager.CloseDocuments();
            ColorBox.ClearLockedColors();

            setWindowPosition(Location);
            setWindowSize(this.Size);
        }

        /// <summary>
        /// Runs one comparison: disables both action buttons, clears previous images and info, and
        /// asks the manager to render the two selected sheets at the track bar's resolution index
        /// into the three previews. It then fills the info panel and recolours the difference
        /// image. The resolution is stored only after a successful run.
        /// </summary>
        private void btn_Compare_Click(object sender, EventArgs e)
        {
            //disable compare button while comparison process performed
            try
            {
                btn_Save.Enabled = false;
                btn_Compare.Enabled = false;

                // Cursor.Current holds only until messages are processed again; finally restores
                // the default even after an error.
                Cursor.Current = Cursors.WaitCursor;

                changeInfoPanelState(false);
                deleteImages();

                float diffPercent = 0.0f;

                // The index is 0 to 3; the same value is written to the registry after success, so
                // the next session starts with it.
                int ResolutionIndex = ResolutionTrackBar.Value;

                // SelectedItem is null when a combo has no sheet; ToString then throws
                // NullReferenceException, which the general catch turns into the generic error
                // text.
                m_drawingCompareManager.Compare(cmb_firstFileSheets.SelectedItem.ToString(),
                                                cmb_secondFileSheets.SelectedItem.ToString(),
                                                ResolutionIndex,
                                                imageBox_FirstFilePreview,
                                                imageBox_SecondFilePreview,
                                                imageBox_DifferencePreview,
                                                out diffPercent,
                                                out m_differenceImageWrapper);

                // Compare comes back from isReady rather than being set to true.
                setActualCompareButtonState();
                btn_Save.Enabled = true;

                fillInformation(diffPercent);
                changeInfoPanelState(true);

                // Redraws the difference preview from the returned wrapper with the chosen colours
                // and checkbox states.
                updateDifferenceImage();

                setResolution(ResolutionIndex);


            }
            catch (DrawingCompareException ex)
            {
                // DrawingCompareException messages are shown as given, and Save stays disabled so
                // no partial result can be written.
                writeErrorMessage(ex.Message);

                btn_Save.Enabled = false;

                return;
            }
            catch
            {
                // Any other exception shows the genericErrorText resource instead of its own
                // message.
                writeErrorMessage(Properties.Resources.genericErrorText);
                btn_Save.Enabled = false;

                return;
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
        }

        /// <summary>
        /// Picks a draft file for one side. The sender decides the side: the first-file browse
        /// button means 1, any other sender 2. The form is disabled while the host dialog is open
        /// and re-enabled in finally even if the dialog call throws.
        /// </summary>
        private void btn_FileOpenBrowse_Click(object sender, EventArgs e)
        {
            //get file path
            object unk = null;
            SolidEdge.Framework.Interop.LinksUpdateOption optLinksUpdateOption;
            SolidEdge.Framework.Interop.DocumentAccess eDocAccMode;
            SolidEdge.Framework.Interop.NotifyOption optNotifyOption;
            string FullName = string.Empty;
            string strFilePath = string.Empty;

            try
            {
                object result = null;

                Enabled = false;
                TopMost = false;

                // nOption and the trailing Type.Missing arguments go to the host's
                // GetOpenFileNameWithOptions unchanged; the chosen path comes back as the result
                // object.
                uint nOption = 3;
                result = m_application.GetOpenFileNameWithOptions(nOption, out optLinksUpdateOption, out FullName, out eDocAccMode, out optNotifyOption, out unk,
                                                                  Properties.Resources.openDFTFileFilter, System.Type.Missing, System.Type.Missing, System.Type.Missing);

                // "as string" turns a null or non-string result into null, which the IsNullOrEmpty
                // check below treats as a cancelled dialog.
                strFilePath = result as string;
            }
            finally
            {
                Enabled = true;
            }

            // A chosen file discards any loaded saved comparison: its path box is cleared, the
            // error state reset, both buttons disabled and all images removed before the file is
            // validated.
            if (!string.IsNullOrEmpty(strFilePath))
            {
                //Clear origianl and new file paths
                edt_ExFileOpenPath.Text = string.Empty;
                m_isErrorMessageEnabled = false;

                btn_Compare.Enabled = false;
                btn_Save.Enabled = false;

                changeInfoPanelState(false);
                deleteImages();

                int fileIndex = (sender == btn_firstFileOpenBrowse) ? 1 : 2;

                //check file extension
                if (System.IO.Path.GetExtension(strFilePath).ToLower() != DEFAULT_DFT_FILE_EXTENSION)
                {
                    // The extension test lowers the case, so "PLAN.DFT" passes; on failure this
                    // side keeps its previous path and sheets, and Compare follows isReady.
                    btn_Compare.Enabled = isReady();
                    writeErrorMessage(Properties.Resources.err_WrongFileMessage);

                    return;
                }
                else
                {
                    /* Do not allow to choose the same file. In this case, when problem with resolution is following,
                       then difference image is not sent correctly. Comparison result are invalid.
                       Moreover, auxiliary draft is saved to the same file than comparison file and comparison
                       file is corrupted. Solid Edge show message: File xxx has been changed outside of Solid Edge...
                    */
                    if ((fileIndex == 1) && (m_drawingCompareManager.SecondFilePath == strFilePath) ||
                         (fileIndex == 2) && (m_drawingCompareManager.FirstFilePath == strFilePath))
                    {
                        // The same-file test compares the full path exactly against the manager's
                        // path for the other side; on a match the error is shown and nothing for
                        // this side changes.
                        btn_Compare.Enabled = isReady();
                        writeErrorMessage(Properties.Resources.err_SameFileMessage);

                        return;
                    }

                }

                //display file name in text box
                TextBox txtBox = (sender == btn_firstFileOpenBrowse) ? edt_FirstFileOpenPath : edt_SecondFileOpenPath;
                ComboBox cmb = (sender == btn_firstFileOpenBrowse) ? cmb_firstFileSheets : cmb_secondFileSheets;

                // Only the file name is shown; the full path goes into the box's tooltip and the
                // saved-comparison tooltip is emptied.
                txtBox.Text = System.IO.Path.GetFileName(strFilePath);

                toolTip.SetToolTip(txtBox, strFilePath);
                toolTip.SetToolTip(edt_ExFileOpenPath, string.Empty);

                // The combo is enabled whether or not IsValidDraftFile accepts the file; when it
                // rejects the file the combo keeps its previous list.
                cmb.Enabled = true;

                if (fileIndex == 1)
                {
                    setFirstFileTitle();
                }
                else
                {
                    setSecondFileTitle();
                }

                if (FileValidator.IsValidDraftFile(strFilePath))
                {
                    try
                    {
                        // Loads this side's file data into the manager. A COMException clears the
                        // side without a message; any other failure shows fileReadError first.
                        // Either way the method returns before the final Focus call.
                        m_drawingCompareManager.InitFileInfo(strFilePath, fileIndex, m_application);
                    }
                    //Force close document from another place
                    catch (System.Runtime.InteropServices.COMException)
                    {
                        clearComparisonData(fileIndex);
                        return;
                    }
                    //Could not initialize documents
                    catch
                    {
                        writeErrorMessage(Properties.Resources.fileReadError);
                        clearComparisonData(fileIndex);
                        return;
                    }
                    
                    //Dont run handler for combo changed event
                    m_dontRunSheetSelectionHandler = true;
                    //fill first and second combos
                    fillFileSheetsCmb(cmb, strFilePath);
                    //return back the behaviour of combo
                    m_dontRunSheetSelectionHandler = false;
                }
            }

            // Reached on cancel and on success alike; recomputes Compare from isReady and takes
            // focus back after the dialog.
            setActualCompareButtonState();
            this.Focus();
        }

        /// <summary>
        /// Reloads a saved comparison from any of its three .bmp files. The chosen name must
        /// contain the diff, new or original suffix, tried in that order, and everything from that
        /// suffix on is cut to get the base name. Choosing base + saveNewSufix + ".bmp" gives base,
        /// from which all three names are rebuilt in the same folder, and all three must exist.
        /// </summary>
        private void btn_OpenExistingComparison_Click(object sender, EventArgs e)
        {
            if (openFileDialogExComparison.ShowDialog() == DialogResult.OK)
            {
                // Loading a saved comparison discards both draft selections, so Compare stays
                // disabled until two files are browsed again.
                changeInfoPanelState(false);
                m_isErrorMessageEnabled = false;
                deleteImages();

                clearComparisonData();

                //check file extension
                if (System.IO.Path.GetExtension(openFileDialogExComparison.FileName).ToLower() != DEFAULT_IMAGE_EXTENSION)
                {
                    writeErrorMessage(Properties.Resources.err_WrongFileMessage);

                    return;
                }
                else
                {
                    //display file name and full path in the text box and tool tip
                    edt_ExFileOpenPath.Text = System.IO.Path.GetFileName(openFileDialogExComparison.FileName);
                    toolTip.SetToolTip(edt_ExFileOpenPath, openFileDialogExComparison.FileName);
                    toolTip.SetToolTip(edt_FirstFileOpenPath, string.Empty);
                    toolTip.SetToolTip(edt_SecondFileOpenPath, string.Empty);

                    //load comparison files
                    string comparisonFileName = System.IO.Path.GetFileNameWithoutExtension(openFileDialogExComparison.FileName);

                    // IndexOf finds the first occurrence, so a base name that itself contains a
                    // suffix text is cut at that point.
                    int idx = comparisonFileName.IndexOf(Properties.Resources.saveDiffSufix);
                    if (idx == -1)
                    {
                        idx = comparisonFileName.IndexOf(Properties.Resources.saveNewSufix);
                        if (idx == -1)
                        {
                            idx = comparisonFileName.IndexOf(Properties.Resources.saveOriginalSufix);
                            if (idx == -1)
                            {
                                writeErrorMessage(Properties.Resources.err_WrongFileMessage);

                                return;
                            }
                        }
                    }
                    //Cut origianl or diff or new sufix from file name
                    string fileName = System.IO.Path.GetFileNameWithoutExtension(openFileDialogExComparison.FileName).Remove(idx);
                    string fileDirectory = System.IO.Path.GetDirectoryName(openFileDialogExComparison.FileName);

                    string originalFileName = System.IO.Path.Combine(fileDirectory, fileName + Properties.Resources.saveOriginalSufix + DEFAULT_IMAGE_EXTENSION);
                    string newFileName = System.IO.Path.Combine(fileDirectory, fileName + Properties.Resources.saveNewSufix + DEFAULT_IMAGE_EXTENSION);
                    string diffFileName = System.IO.Path.Combine(fileDirectory, fileName + Properties.Resources.saveDiffSufix + DEFAULT_IMAGE_EXTENSION);

                    // Stops with an error unless all three files exist; the grouping of the test
                    // gives the same result as requiring each one.
                    if (!(System.IO.File.Exists(originalFileName) && System.IO.File.Exists(newFileName)) ||
                        !System.IO.File.Exists(diffFileName))
                    {
                        writeErrorMessage(Properties.Resources.err_OpenComparisonNotExistsMessage);

                        return;
                    }

                    // The diff bitmap is used directly: its right-column pixels return the colours
                    // saveColorInBitmap wrote, and it serves as both the wrapper source and the
                    // displayed image. A Bitmap built from a path keeps that file open for the
                    // bitmap's lifetime.
                    Bitmap bitmap = new Bitmap(diffFileName);

                    Color firstFileColor = bitmap.GetPixel(bitmap.Width - 1, bitmap.Height - 1);
                    Color secondFileColor = bitmap.GetPixel(bitmap.Width - 1, bitmap.Height - 2);
                    Color backgroundColor = bitmap.GetPixel(bitmap.Width - 1, bitmap.Height - 3);

                    ColorBox.ClearLockedColors();

                    cmb_FirstFileDisplayColor.SetColor(firstFileColor);

                    cmb_SecondFileDisplayColor.SetColor(secondFileColor);

                    cmb_Background.SetColor(backgroundColor);

                    // The wrapper is built from the bitmap and the recovered colours;
                    // updateDifferenceImage later asks it for images in other colours.
                    m_differenceImageWrapper = new ImageWrapper(bitmap, firstFileColor, secondFileColor, backgroundColor);

                    // Buffers are rebuilt before SetImage, then each image is fitted to its box;
                    // the two file previews get a null background.
                    imageBox_DifferencePreview.UpdateBuffer();
                    imageBox_FirstFilePreview.UpdateBuffer();
                    imageBox_SecondFilePreview.UpdateBuffer();

                    imageBox_DifferencePreview.SetImage(bitmap, backgroundColor);
                    imageBox_FirstFilePreview.SetImage(new Bitmap(originalFileName), null);
                    imageBox_SecondFilePreview.SetImage(new Bitmap(newFileName), null);

                    imageBox_DifferencePreview.Fit(false);
                    imageBox_FirstFilePreview.Fit(false);
                    imageBox_SecondFilePreview.Fit(false);

                    // Both path boxes are empty here, so the titles show the saved-comparison
                    // captions.
                    setFirstFileTitle();
                    setSecondFileTitle();
                }
            }
        }

        /// <summary>
        /// Writes three .bmp files beside the chosen name, with its extension dropped and a suffix
        /// added: for folder\result.bmp they are result plus saveDiffSufix, saveOriginalSufix and
        /// saveNewSufix, each ending in .bmp. The colours are written into the difference image
        /// first, so a later load can restore them.
        /// </summary>
        private void btn_Save_Click(object sender, EventArgs e)
        {
            if (saveFileDialog.ShowDialog() == DialogResult.OK)
            {
                saveColorInBitmap();

                imageBox_DifferencePreview.UserImage.Save(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(saveFileDialog.FileName), System.IO.Path.GetFileNameWithoutExtension(saveFileDialog.FileName)) + Properties.Resources.saveDiffSufix + DEFAULT_IMAGE_EXTENSION);
                imageBox_FirstFilePreview.UserImage.Save(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(saveFileDialog.FileName), System.IO.Path.GetFileNameWithoutExtension(saveFileDialog.FileName)) + Properties.Resources.saveOriginalSufix + DEFAULT_IMAGE_EXTENSION);
                imageBox_SecondFilePreview.UserImage.Save(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(saveFileDialog.FileName), System.IO.Path.GetFileNameWithoutExtension(saveFileDialog.FileName)) + Properties.Resources.saveNewSufix + DEFAULT_IMAGE_EXTENSION);
            }
        }

        /// <summary>
        /// Closing runs FormClosing, which releases documents and stores the window placement.
        /// </summary>
        private void btn_Close_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Posts the registered "JContextHelpByHelpID" message to the host's main window with the
        /// help ID in wParam; PostMessage returns without waiting and its result is not checked.
        /// </summary>
        private void DrawingCompareForm_HelpButtonClicked(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Call SE help for this state.
            uint helpMessage = HelpUtil.RegisterWindowMessage("JContextHelpByHelpID");
            IntPtr wParam = new IntPtr(100602); //see Solid Edge Help Guide HelpID Join Async (100602)
            bool bJContextHelp = HelpUtil.PostMessage(new System.Runtime.InteropServices.HandleRef(m_application, new IntPtr(m_application.hWnd)), helpMessage, IntPtr.Zero, wParam);
        }

        /// <summary>
        /// Runs for both sheet combos, including changes made from code. The title and Compare
        /// state are always refreshed, and the cross-combo sync below runs at most once. With
        /// first-file sheets Sheet1 and Sheet2 and second-file sheets Sheet2 and Sheet3, picking
        /// Sheet2 in the first selects Sheet2 in the second; later picks are not mirrored. Bindings
        /// made under m_dontRunSheetSelectionHandler return before the flag is cleared, so the
        /// first user pick is the one mirrored.
        /// </summary>
        private void cmb_FileSheets_SelectedValueChanged(object sender, EventArgs e)
        {
            setActualCompareButtonState();

            if (sender == cmb_firstFileSheets)
            {
                setFirstFileTitle();
            }
            else
            {
                setSecondFileTitle();
            }

            //Synchronize the sheet selection of both combos only the first time
            if (!m_firstTimeDiffSheetsSelected || m_dontRunSheetSelectionHandler)
            {
                return;
            }

            if (sender == cmb_firstFileSheets)
            {
                if (cmb_firstFileSheets.SelectedItem != null && cmb_secondFileSheets.Items.Contains(cmb_firstFileSheets.SelectedItem))
                {
                    // The guard stops the handler run raised by this assignment from syncing back
                    // the other way.
                    m_dontRunSheetSelectionHandler = true;
                    cmb_secondFileSheets.SelectedItem = cmb_firstFileSheets.SelectedItem;
                    m_dontRunSheetSelectionHandler = false;
                }
            }

            if (sender == cmb_secondFileSheets)
            {
                if (cmb_secondFileSheets.SelectedItem != null && cmb_firstFileSheets.Items.Contains(cmb_secondFileSheets.SelectedItem))
                {
                    m_dontRunSheetSelectionHandler = true;
                    cmb_firstFileSheets.SelectedItem = cmb_secondFileSheets.SelectedItem;
                    m_dontRunSheetSelectionHandler = false;
                }
            }

            // Cleared even when the other combo has no matching sheet, so only the first user pick
            // is ever considered.
            m_firstTimeDiffSheetsSelected = false;
        }

        private void cmb_ViewMode_SelectedIndexChanged(object sender, EventArgs e)
        {
            // A pending error message is wiped, together with the images, before the layout
            // switches, so it does not carry into the new view.
            if (m_isErrorMessageEnabled)
            {
                m_isErrorMessageEnabled = false;
                changeInfoPanelState(false);
                deleteImages();
            }

            // Modes are matched by the same resource texts that Load adds to the combo, so both
            // places must use the same resources.
            if (cmb_ViewMode.Text == Properties.Resources.viewMode_AllViews)
            {
                showMultipleImages();
            }
            else if (cmb_ViewMode.Text == Properties.Resources.viewMode_File1Only)
            {
                showFirstFileImage();
            }
            else if (cmb_ViewMode.Text == Properties.Resources.viewMode_File2Only)
            {
                showSecondFileImage();
            }
            else if (cmb_ViewMode.Text == Properties.Resources.viewMode_InformationOnly)
            {
                showInfoImage();
            }
            else if (cmb_ViewMode.Text == Properties.Resources.viewMode_DifferencesOnly)
            {
                showDifferenceImage();
            }
        }

        private void chkBox_ShowFirstFileElements_CheckedChanged(object sender, EventArgs e)
        {
            // Either checkbox redraws the difference image; before any comparison nothing happens
            // because the wrapper is null.
            updateDifferenceImage();
        }

        private void chkBox_ShowSecondFileElements_CheckedChanged(object sender, EventArgs e)
        {
            updateDifferenceImage();
        }

        private void cmb_firstFileDisplayColor_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Adds the newly chosen colour to the other two colour boxes when they lack it, so a
            // colour picked in one box is offered in all three; the difference image is redrawn
            // only once it exists.
            if (!cmb_SecondFileDisplayColor.CheckColorAlreadyExist((DropDownItem)cmb_FirstFileDisplayColor.SelectedItem))
            {
                cmb_SecondFileDisplayColor.AddColor((DropDownItem)cmb_FirstFileDisplayColor.SelectedItem);
            }

            if (!cmb_Background.CheckColorAlreadyExist((DropDownItem)cmb_FirstFileDisplayColor.SelectedItem))
            {
                cmb_Background.AddColor((DropDownItem)cmb_FirstFileDisplayColor.SelectedItem);
            }

            if (imageBox_DifferencePreview.UserImage != null)
            {
                updateDifferenceImage();
            }
        }

        private void cmb_secondFileDisplayColor_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Same colour sharing as the first-file handler, from the second-file box.
            if (!cmb_FirstFileDisplayColor.CheckColorAlreadyExist((DropDownItem)cmb_SecondFileDisplayColor.SelectedItem))
            {
                cmb_FirstFileDisplayColor.AddColor((DropDownItem)cmb_SecondFileDisplayColor.SelectedItem);
            }

            if (!cmb_Background.CheckColorAlreadyExist((DropDownItem)cmb_SecondFileDisplayColor.SelectedItem))
            {
                cmb_Background.AddColor((DropDownItem)cmb_SecondFileDisplayColor.SelectedItem);
            }

            if (imageBox_DifferencePreview.UserImage != null)
            {
                updateDifferenceImage();
            }
        }

        private void cmb_Background_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Same colour sharing, from the background box.
            if (!cmb_FirstFileDisplayColor.CheckColorAlreadyExist((DropDownItem)cmb_Background.SelectedItem))
            {
                cmb_FirstFileDisplayColor.AddColor((DropDownItem)cmb_Background.SelectedItem);
            }

            if (!cmb_SecondFileDisplayColor.CheckColorAlreadyExist((DropDownItem)cmb_Background.SelectedItem))
            {
                cmb_SecondFileDisplayColor.AddColor((DropDownItem)cmb_Background.SelectedItem);
            }

            if (imageBox_DifferencePreview.UserImage != null)
            {
                updateDifferenceImage();

                // The box's BackColor is also set so the area around the image matches the new
                // background.
                imageBox_DifferencePreview.BackColor = (cmb_Background.SelectedItem as DropDownItem).Color;
            }
        }

        private void pictureBox_Preview_MouseLeave(object sender, EventArgs e)
        {
            // Moving focus to the info layout leaves the preview just left unfocused, so the
            // Focused checks in imageBox_ImageManipulation no longer skip it.
            tablePnl_InfoPreviewLayout.Focus();
        }

        private void DrawingCompareForm_ResizeEnd(object sender, EventArgs e)
        {
            // Images are re-fitted once, when the drag ends, rather than at every intermediate
            // size.
            resizeImageControls();
        }

        /// <summary>
        /// WinForms passes HandledMouseEventArgs for wheel events; setting Handled stops the combo
        /// from changing its selection when the wheel turns over it.
        /// </summary>
        private void cmb_ViewMode_MouseWheel(object sender, MouseEventArgs e)
        {
            ((HandledMouseEventArgs)e).Handled = true;
        }

        /// <summary>
        /// Owner-drawn tooltip: the system draws background and border, then the text is drawn
        /// unwrapped with "&amp;" shown literally, offset 10 pixels right and 5 down so it sits
        /// inside the padding toolTip_Popup adds.
        /// </summary>
        private void toolTip_Draw(object sender, DrawToolTipEventArgs e)
        {
            e.DrawBackground();
            e.DrawBorder();

            StringFormat sf = new StringFormat();
            sf.Alignment = StringAlignment.Near;
            sf.LineAlignment = StringAlignment.Near;
            sf.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
            sf.FormatFlags = StringFormatFlags.NoWrap;

            e.Graphics.DrawString(e.ToolTipText, e.Font,
                                  new SolidBrush(((ToolTip)sender).ForeColor),
                                  TOOLTIP_PADDING, TOOLTIP_PADDING / 2, sf);
        }

        private void toolTip_Popup(object sender, PopupEventArgs e)
        {
            // A 120x20 tooltip becomes 130x30.
            e.ToolTipSize = new Size(e.ToolTipSize.Width + TOOLTIP_PADDING, e.ToolTipSize.Height + TOOLTIP_PADDING);
        }

        /// <summary>
        /// Registry.SetValue creates the key when it is missing and stores an int as a DWORD.
        /// </summary>
        private void setResolution(int nRes)
        {
            // Add value
            Microsoft.Win32.Registry.SetValue(m_HKCUPath, "Resolution", nRes);
        }
        /// <summary>
        /// Registry.GetValue returns null when the key does not exist and the default 1 when only
        /// the value is missing; unboxing null to int throws NullReferenceException, which also
        /// falls back to 1, the designer's starting value.
        /// </summary>
        private int getResolution()
        {
            int nRes;

            try
            {
                nRes = (int)Microsoft.Win32.Registry.GetValue(m_HKCUPath, "Resolution", 1);
            }
            catch (System.NullReferenceException)
            {
                nRes = 1;
            }

            return nRes;
        }

        /// <summary>
        /// Stores X and Y as separate DWORD values that getWindowPosition reads back.
        /// </summary>
        private void setWindowPosition(Point pointWindowPosition)
        {
            Microsoft.Win32.Registry.SetValue(m_HKCUPath, "WindowPositionX", pointWindowPosition.X);
            Microsoft.Win32.Registry.SetValue(m_HKCUPath, "WindowPositionY", pointWindowPosition.Y);
        }

        /// <summary>
        /// Both coordinates default to 0 the same way getResolution defaults. Only upper bounds are
        /// tested: an X at or beyond the virtual screen width, or a Y at or beyond its height,
        /// resets both to 0, so with a 3840-pixel-wide virtual screen a stored X of 4000 becomes 0.
        /// </summary>
        private Point getWindowPosition()
        {
            Point point = new Point();

            try
            {
                point.X = (int)Microsoft.Win32.Registry.GetValue(m_HKCUPath, "WindowPositionX", 0);
                point.Y = (int)Microsoft.Win32.Registry.GetValue(m_HKCUPath, "WindowPositionY", 0);
            }
            catch (System.NullReferenceException)
            {
                point.X = 0;
                point.Y = 0;
            }

            // Restore to screen if tool location is beyond boundary
            if (point.X >= SystemInformation.VirtualScreen.Width || point.Y >= SystemInformation.VirtualScreen.Height)
            {
                point.X = 0;
                point.Y = 0;
            }

            return point;
        }

        /// <summary>
        /// Stores width and height as DWORD values that getWindowSize reads back.
        /// </summary>
        private void setWindowSize(Size sizeWindowSize)
        {
            Microsoft.Win32.Registry.SetValue(m_HKCUPath, "WindowSizeWidth", sizeWindowSize.Width);
            Microsoft.Win32.Registry.SetValue(m_HKCUPath, "WindowSizeHeight", sizeWindowSize.Height);
        }

        private Size getWindowSize()
        {
            Size size = new Size();

            try
            {
                // 0x0 comes back when nothing is stored. Load raises it to the MinimumSize it sets.
                size.Width = (int)Microsoft.Win32.Registry.GetValue(m_HKCUPath, "WindowSizeWidth", 0);
                size.Height = (int)Microsoft.Win32.Registry.GetValue(m_HKCUPath, "WindowSizeHeight", 0);
            }
            catch (System.NullReferenceException)
            {
                // A missing key reaches this catch through the null unboxing and gives the same
                // 0x0 as a missing value.
                size.Width = 0;
                size.Height = 0;
            }

            return size;
        }
        #endregion EventHandlers
    }
}
