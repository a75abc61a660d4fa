namespace INVmat2SEMat {
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Resource1 {
        private static global::System.Resources.ResourceManager resourceMan;
        private static global::System.Globalization.CultureInfo resourceCulture;

        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Resource1() {
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("INVmat2SEMat.Resource1", typeof(Resource1).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }

        internal static string HelpString {
            get {
                return ResourceManager.GetString("HelpString", resourceCulture);
            }
        }

        internal static string INVFileDialogFilter {
            get {
                return ResourceManager.GetString("INVFileDialogFilter", resourceCulture);
            }
        }

        internal static string strDocumentError {
            get {
                return ResourceManager.GetString("strDocumentError", resourceCulture);
            }
        }

        internal static string strExtension_ADSKLIB {
            get {
                return ResourceManager.GetString("strExtension_ADSKLIB", resourceCulture);
            }
        }

        internal static string strImproperDoc {
            get {
                return ResourceManager.GetString("strImproperDoc", resourceCulture);
            }
        }

        internal static string strInvalidINVMaterialFile {
            get {
                return ResourceManager.GetString("strInvalidINVMaterialFile", resourceCulture);
            }
        }

        internal static string strInvFail {
            get {
                return ResourceManager.GetString("strInvFail", resourceCulture);
            }
        }
        
        internal static string strINVFileOverwrite {
            get {
                return ResourceManager.GetString("strINVFileOverwrite", resourceCulture);
            }
        }
        
        internal static string strInvLib {
            get {
                return ResourceManager.GetString("strInvLib", resourceCulture);
            }
        }
        
        internal static string strINVMaterialMigrationComplete {
            get {
                return ResourceManager.GetString("strINVMaterialMigrationComplete", resourceCulture);
            }
        }
        
        internal static string strInvMatLibError {
            get {
                return ResourceManager.GetString("strInvMatLibError", resourceCulture);
            }
        }
        
        internal static string strINVProvideCorrectFolderPath {
            get {
                return ResourceManager.GetString("strINVProvideCorrectFolderPath", resourceCulture);
            }
        }
        
        internal static string strInvRunning {
            get {
                return ResourceManager.GetString("strInvRunning", resourceCulture);
            }
        }
        
        internal static string strINVTitle {
            get {
                return ResourceManager.GetString("strINVTitle", resourceCulture);
            }
        }
        
        internal static string strINVValidadsklinPath {
            get {
                return ResourceManager.GetString("strINVValidadsklinPath", resourceCulture);
            }
        }
        
        internal static string strINVWarning {
            get {
                return ResourceManager.GetString("strINVWarning", resourceCulture);
            }
        }
        
        internal static string strMatName {
            get {
                return ResourceManager.GetString("strMatName", resourceCulture);
            }
        }
        
        internal static string strMessageTitle {
            get {
                return ResourceManager.GetString("strMessageTitle", resourceCulture);
            }
        }
        
        internal static string strMsg_InvsNotStarted {
            get {
                return ResourceManager.GetString("strMsg_InvsNotStarted", resourceCulture);
            }
        }
        
        internal static string strMsg_SolidEdgeNotStarted {
            get {
                return ResourceManager.GetString("strMsg_SolidEdgeNotStarted", resourceCulture);
            }
        }
        
        internal static string strOpenFile {
            get {
                return ResourceManager.GetString("strOpenFile", resourceCulture);
            }
        }
        
        internal static string strReadOnly {
            get {
                return ResourceManager.GetString("strReadOnly", resourceCulture);
            }
        }
        
        internal static string strRegName_Path_INV {
            get {
                return ResourceManager.GetString("strRegName_Path_INV", resourceCulture);
            }
        }
        
        internal static string strRegName_Path_SE {
            get {
                return ResourceManager.GetString("strRegName_Path_SE", resourceCulture);
            }
        }
        
        internal static string strSEAndInvRunning {
            get {
                return ResourceManager.GetString("strSEAndInvRunning", resourceCulture);
            }
        }
        
        internal static string strSelFolder {
            get {
                return ResourceManager.GetString("strSelFolder", resourceCulture);
            }
        }
        
        internal static string strSELib {
            get {
                return ResourceManager.GetString("strSELib", resourceCulture);
            }
        }
        
        internal static string strSEProcessFail {
            get {
                return ResourceManager.GetString("strSEProcessFail", resourceCulture);
            }
        }
        
        internal static string strSERunning {
            get {
                return ResourceManager.GetString("strSERunning", resourceCulture);
            }
        }
        
        internal static string strSEWriteLibfail {
            get {
                return ResourceManager.GetString("strSEWriteLibfail", resourceCulture);
            }
        }
    }
}
