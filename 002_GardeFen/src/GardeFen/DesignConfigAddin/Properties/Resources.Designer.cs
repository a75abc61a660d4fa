namespace GardeFen.DesignConfigAddin.Properties {
    using System;
    
    
    /// <summary>
    ///   Classe di risorse fortemente tipizzata per la ricerca di stringhe localizzate e così via.
    /// </summary>
    // Questa classe è stata generata automaticamente dalla classe StronglyTypedResourceBuilder
    // con la classe di utilità ResGen o Visual Studio.
    // Per aggiungere o rimuovere un membro, modificare il proprio file con estensione ResX ed eseguire nuovamente ResGen
    // con l'opzione /str oppure ricompilare il progetto VS.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Resources {
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Resources() {
        }
        
        /// <summary>
        ///   Restituisce l'istanza di ResourceManager nella cache utilizzata da questa classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("GardeFen.DesignConfigAddin.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Esegue l'override della proprietà CurrentUICulture del thread corrente per tutte le
        ///   ricerche di risorse eseguite mediante l'utilizzo di questa classe di risorse fortemente tipizzata.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap about {
            get {
                object obj = ResourceManager.GetObject("about", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap about2 {
            get {
                object obj = ResourceManager.GetObject("about2", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap AddConstant_16 {
            get {
                object obj = ResourceManager.GetObject("AddConstant-16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap AddModel_16 {
            get {
                object obj = ResourceManager.GetObject("AddModel_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap AddParameter_16 {
            get {
                object obj = ResourceManager.GetObject("AddParameter_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap ArrowDown_16 {
            get {
                object obj = ResourceManager.GetObject("ArrowDown_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap ArrowUp_16 {
            get {
                object obj = ResourceManager.GetObject("ArrowUp_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Back_24 {
            get {
                object obj = ResourceManager.GetObject("Back_24", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap BrowsedDocuments_16 {
            get {
                object obj = ResourceManager.GetObject("BrowsedDocuments_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap CADProp_16 {
            get {
                object obj = ResourceManager.GetObject("CADProp_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap CADvar_16 {
            get {
                object obj = ResourceManager.GetObject("CADvar_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Column_Remove_16 {
            get {
                object obj = ResourceManager.GetObject("Column_Remove_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap ColumnAdd_16 {
            get {
                object obj = ResourceManager.GetObject("ColumnAdd_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Condition_16 {
            get {
                object obj = ResourceManager.GetObject("Condition_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Constant_16 {
            get {
                object obj = ResourceManager.GetObject("Constant_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap csys_16 {
            get {
                object obj = ResourceManager.GetObject("csys-16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap DataFile {
            get {
                object obj = ResourceManager.GetObject("DataFile", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap DBconnect {
            get {
                object obj = ResourceManager.GetObject("DBconnect", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap DBSelect {
            get {
                object obj = ResourceManager.GetObject("DBSelect", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Delete {
            get {
                object obj = ResourceManager.GetObject("Delete", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Delete_16 {
            get {
                object obj = ResourceManager.GetObject("Delete-16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Delete_Model {
            get {
                object obj = ResourceManager.GetObject("Delete Model", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap empty_box_16 {
            get {
                object obj = ResourceManager.GetObject("empty-box-16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap ExcelEdit_16 {
            get {
                object obj = ResourceManager.GetObject("ExcelEdit_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap ExecOnValues {
            get {
                object obj = ResourceManager.GetObject("ExecOnValues", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Expand {
            get {
                object obj = ResourceManager.GetObject("Expand", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Expression_16 {
            get {
                object obj = ResourceManager.GetObject("Expression_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap FaceStyle {
            get {
                object obj = ResourceManager.GetObject("FaceStyle", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap FeatureSuppress_16 {
            get {
                object obj = ResourceManager.GetObject("FeatureSuppress-16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap formula_16 {
            get {
                object obj = ResourceManager.GetObject("formula_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap GetRange {
            get {
                object obj = ResourceManager.GetObject("GetRange", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Group_16 {
            get {
                object obj = ResourceManager.GetObject("Group-16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap GroupingOn_Off_16 {
            get {
                object obj = ResourceManager.GetObject("GroupingOn-Off-16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap ImportValues {
            get {
                object obj = ResourceManager.GetObject("ImportValues", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap InOutDat {
            get {
                object obj = ResourceManager.GetObject("InOutDat", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap LicenseRemove {
            get {
                object obj = ResourceManager.GetObject("LicenseRemove", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap material_set {
            get {
                object obj = ResourceManager.GetObject("material-set", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap MenuItemCopy {
            get {
                object obj = ResourceManager.GetObject("MenuItemCopy", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap MenuItemPaste {
            get {
                object obj = ResourceManager.GetObject("MenuItemPaste", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Model_Picker_16 {
            get {
                object obj = ResourceManager.GetObject("Model_Picker_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap ModelSave {
            get {
                object obj = ResourceManager.GetObject("ModelSave", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Multiple_Values_16 {
            get {
                object obj = ResourceManager.GetObject("Multiple_Values_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Next_24 {
            get {
                object obj = ResourceManager.GetObject("Next_24", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Open {
            get {
                object obj = ResourceManager.GetObject("Open", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Icon loccalizzata.
        /// </summary>
        internal static System.Drawing.Icon Overlay_Conditioned {
            get {
                object obj = ResourceManager.GetObject("Overlay_Conditioned", resourceCulture);
                return ((System.Drawing.Icon)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap PackAndGo_Gray_16 {
            get {
                object obj = ResourceManager.GetObject("PackAndGo-Gray-16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap PackAndGo_Gray_24 {
            get {
                object obj = ResourceManager.GetObject("PackAndGo-Gray-24", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Pause {
            get {
                object obj = ResourceManager.GetObject("Pause", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Play {
            get {
                object obj = ResourceManager.GetObject("Play", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Properties_16 {
            get {
                object obj = ResourceManager.GetObject("Properties_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Refresh_16 {
            get {
                object obj = ResourceManager.GetObject("Refresh-16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Reload_16 {
            get {
                object obj = ResourceManager.GetObject("Reload-16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Rename_Rule_16 {
            get {
                object obj = ResourceManager.GetObject("Rename-Rule-16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap ReplaceComponent_16 {
            get {
                object obj = ResourceManager.GetObject("ReplaceComponent-16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap RePlay_16 {
            get {
                object obj = ResourceManager.GetObject("RePlay-16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap RowAdd_16 {
            get {
                object obj = ResourceManager.GetObject("RowAdd_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap RowRemove_16 {
            get {
                object obj = ResourceManager.GetObject("RowRemove_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap RuleAdd_16 {
            get {
                object obj = ResourceManager.GetObject("RuleAdd_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Rules_Checker_16 {
            get {
                object obj = ResourceManager.GetObject("Rules-Checker-16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Run_INACTIVE {
            get {
                object obj = ResourceManager.GetObject("Run_INACTIVE", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap SelectAll_16 {
            get {
                object obj = ResourceManager.GetObject("SelectAll_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Selected {
            get {
                object obj = ResourceManager.GetObject("Selected", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap SelectInverse_16 {
            get {
                object obj = ResourceManager.GetObject("SelectInverse_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap SpacerBlu {
            get {
                object obj = ResourceManager.GetObject("SpacerBlu", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap SpacerGray {
            get {
                object obj = ResourceManager.GetObject("SpacerGray", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Step {
            get {
                object obj = ResourceManager.GetObject("Step", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Step1Icon_CURRENT {
            get {
                object obj = ResourceManager.GetObject("Step1Icon_CURRENT", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Step1Icon_DONE {
            get {
                object obj = ResourceManager.GetObject("Step1Icon_DONE", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Step1Icon_INACTIVE {
            get {
                object obj = ResourceManager.GetObject("Step1Icon_INACTIVE", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Step2Icon_CURRENT {
            get {
                object obj = ResourceManager.GetObject("Step2Icon_CURRENT", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Step2Icon_DONE {
            get {
                object obj = ResourceManager.GetObject("Step2Icon_DONE", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Step2Icon_INACTIVE {
            get {
                object obj = ResourceManager.GetObject("Step2Icon_INACTIVE", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Step3Icon_CURRENT {
            get {
                object obj = ResourceManager.GetObject("Step3Icon_CURRENT", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Step3Icon_DONE {
            get {
                object obj = ResourceManager.GetObject("Step3Icon_DONE", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Step3Icon_INACTIVE {
            get {
                object obj = ResourceManager.GetObject("Step3Icon_INACTIVE", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Step4Icon_CURRENT {
            get {
                object obj = ResourceManager.GetObject("Step4Icon_CURRENT", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Step4Icon_DONE {
            get {
                object obj = ResourceManager.GetObject("Step4Icon_DONE", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Step4Icon_INACTIVE {
            get {
                object obj = ResourceManager.GetObject("Step4Icon_INACTIVE", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Stop {
            get {
                object obj = ResourceManager.GetObject("Stop", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap SubConfigPlay_16 {
            get {
                object obj = ResourceManager.GetObject("SubConfigPlay-16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap SwitchLicense {
            get {
                object obj = ResourceManager.GetObject("SwitchLicense", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Tags {
            get {
                object obj = ResourceManager.GetObject("Tags", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Tools {
            get {
                object obj = ResourceManager.GetObject("Tools", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap TruthTable_16 {
            get {
                object obj = ResourceManager.GetObject("TruthTable_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Type {
            get {
                object obj = ResourceManager.GetObject("Type", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Undo_16 {
            get {
                object obj = ResourceManager.GetObject("Undo_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap UnselectAll_16 {
            get {
                object obj = ResourceManager.GetObject("UnselectAll_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Update_Links {
            get {
                object obj = ResourceManager.GetObject("Update Links", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Cerca una risorsa di tipo System.Drawing.Bitmap loccalizzata.
        /// </summary>
        internal static System.Drawing.Bitmap Var_Table_16 {
            get {
                object obj = ResourceManager.GetObject("Var_Table_16", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
    }
}
