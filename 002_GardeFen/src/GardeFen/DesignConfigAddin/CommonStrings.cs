/*
 * Supplies the add-in's user-facing text as static string properties, and every property reads its
 * text from the DesignConfigResources.strings resource class again each time it is read. Two
 * global switches, LanguageToken and LanguageDebug, change what every getter returns. With
 * LanguageToken set, a getter returns its bracketed resource key instead of any translated text.
 * Otherwise, with LanguageDebug set, the resource text is wrapped in the markers supplied by pfx
 * and sfx. Nothing is cached, so flipping either switch affects the very next read of any
 * property, and some strings are format templates meant for string.Format.
 */
using System;
using System.CodeDom;
using System.Drawing;
using System.Windows.Forms;
using System.Diagnostics;

namespace GardeFen.DesignConfigAddin
{
    static class CommonStrings
    {
        /// <summary>
        /// When true and LanguageToken is false, every translated string comes back as "[C:" + text
        /// + "]", which marks on screen any text that was obtained through this class; when false,
        /// pfx and sfx are empty and the text passes through unchanged.
        /// </summary>
        public static bool LanguageDebug { get; set; }
        /// <summary>
        /// Takes precedence over LanguageDebug: when true, a getter returns only the literal key in
        /// brackets, for example OK yields "[cmn_ok]", and the resource class is not read at all.
        /// Both switches are plain static auto-properties with no locking, so they are shared by
        /// every caller in the process.
        /// </summary>
        public static bool LanguageToken { get; set; }
        /// <summary>
        /// Opening debug marker. It is evaluated on each use rather than stored, so it always
        /// reflects the current LanguageDebug value; an empty string keeps the concatenation in the
        /// getters a no-op.
        /// </summary>
        private static string pfx { get { return LanguageDebug ? "[C:" : "";} }
        /// <summary>
        /// Closing counterpart of pfx, likewise empty unless LanguageDebug is set.
        /// </summary>
        private static string sfx { get { return LanguageDebug ? "]" : "";} }

        /// <summary>
        /// Every property below follows this two-branch shape: the token check first, then pfx +
        /// resource text + sfx. Worked example with LanguageDebug true and LanguageToken false: if
        /// the resource text were "Label", the result is "[C:" + "Label" + "]" = "[C:Label]"; with
        /// both switches false it is just "Label".
        /// </summary>
        public static string AddinLabel { get { if (LanguageToken) return "[cmn_addin_label]"; else return pfx + DesignConfigResources.strings.cmn_addin_label + sfx;} }
        public static string AddinDescription { get {if (LanguageToken) return "[cmn_addin_description]"; else return pfx + DesignConfigResources.strings.cmn_addin_description + sfx;} }
        public static string Play { get { if (LanguageToken) return "[cmn_play]"; else return pfx + DesignConfigResources.strings.cmn_play + sfx;} }
        public static string Debug { get { if (LanguageToken) return "[cmn_debug]"; else return pfx + DesignConfigResources.strings.cmn_debug + sfx; } }
        /// <summary>
        /// OK and Cancel are plain captions with no format items in either mode, so they can be
        /// assigned straight to a control's text.
        /// </summary>
        public static string OK { get { if (LanguageToken) return "[cmn_ok]"; else return pfx + DesignConfigResources.strings.cmn_ok + sfx;}  }
        public static string Cancel { get { if (LanguageToken) return "[cmn_cancel]"; else return pfx + DesignConfigResources.strings.cmn_cancel + sfx; } }
        public static string True { get { if (LanguageToken) return "[cmn_true]"; else return pfx + DesignConfigResources.strings.cmn_true + sfx; } }
        public static string False { get { if (LanguageToken) return "[cmn_false]"; else return pfx + DesignConfigResources.strings.cmn_false + sfx; } }
        public static string Name { get { if (LanguageToken) return "[cmn_name]"; else return pfx + DesignConfigResources.strings.cmn_name + sfx; } }
        public static string Value { get { if (LanguageToken) return "[cmn_value]"; else return pfx + DesignConfigResources.strings.cmn_value + sfx; } }
        public static string Description { get { if (LanguageToken) return "[cmn_description]"; else return pfx + DesignConfigResources.strings.cmn_description + sfx; } }
        /// <summary>
        /// The token form has no format items, so any text a caller inserts must already be in the
        /// resource string itself.
        /// </summary>
        public static string DuplicatedRule { get { if (LanguageToken) return "[cmn_duplicatedRule]"; else return pfx + DesignConfigResources.strings.cmn_duplicatedRule + sfx; } }
        public static string Expression { get { if (LanguageToken) return "[cmn_expression]"; else return pfx + DesignConfigResources.strings.cmn_expression + sfx; } }
        public static string Field { get { if (LanguageToken) return "[cmn_field]"; else return pfx + DesignConfigResources.strings.cmn_field + sfx; } }
        public static string Label { get { if (LanguageToken) return "[cmn_label]"; else return pfx + DesignConfigResources.strings.cmn_label + sfx; } }
        public static string Type { get { if (LanguageToken) return "[cmn_type]"; else return pfx + DesignConfigResources.strings.cmn_type + sfx; } }
        public static string Image { get { if (LanguageToken) return "[cmn_image]"; else return pfx + DesignConfigResources.strings.cmn_image + sfx; } }
        public static string Format { get { if (LanguageToken) return "[cmn_format]"; else return pfx + DesignConfigResources.strings.cmn_format + sfx; } }
        public static string Tags { get { if (LanguageToken) return "[cmn_tags]"; else return pfx + DesignConfigResources.strings.cmn_tags + sfx; } }
        public static string Unit { get { if (LanguageToken) return "[cmn_unit]"; else return pfx + DesignConfigResources.strings.cmn_unit + sfx; } }
        public static string Group { get { if (LanguageToken) return "[cmn_group]"; else return pfx + DesignConfigResources.strings.cmn_group + sfx; } }
        public static string Reference { get { if (LanguageToken) return "[cmn_reference]"; else return pfx + DesignConfigResources.strings.cmn_reference + sfx; } }
        public static string ImageFiles { get { if (LanguageToken) return "[cmn_imageFiles]"; else return pfx + DesignConfigResources.strings.cmn_imageFiles + sfx; } }
        public static string AllFiles { get { if (LanguageToken) return "[cmn_allFiles]"; else return pfx + DesignConfigResources.strings.cmn_allFiles + sfx; } }
        public static string Document { get { if (LanguageToken) return "[cmn_document]"; else return pfx + DesignConfigResources.strings.cmn_document + sfx; } }
        public static string AsmDocs { get { if (LanguageToken) return "[cmn_asmDocs]"; else return pfx + DesignConfigResources.strings.cmn_asmDocs + sfx; } }
        public static string ParDocs { get { if (LanguageToken) return "[cmn_parDocs]"; else return pfx + DesignConfigResources.strings.cmn_parDocs + sfx; } }
        public static string ShmDocs { get { if (LanguageToken) return "[cmn_shmDocs]"; else return pfx + DesignConfigResources.strings.cmn_shmDocs + sfx; } }
        public static string PwdDocs { get { if (LanguageToken) return "[cmn_pwdDocs]"; else return pfx + DesignConfigResources.strings.cmn_pwdDocs + sfx; } }
        public static string DftDocs { get { if (LanguageToken) return "[cmn_dftDocs]"; else return pfx + DesignConfigResources.strings.cmn_dftDocs + sfx; } }
        public static string Unknown { get { if (LanguageToken) return "[cmn_unknown]"; else return pfx + DesignConfigResources.strings.cmn_unknown + sfx; } }
        /// <summary>
        /// Missing_File and Missing_Expression return bare text, while the PlaceHolder properties
        /// below wrap similar text in angle brackets.
        /// </summary>
        public static string Missing_File { get { if (LanguageToken) return "[cmn_missing_file]"; else return pfx + DesignConfigResources.strings.cmn_missing_file + sfx; } }
        public static string Missing_Expression { get { if (LanguageToken) return "[cmn_missing_expression]"; else return pfx + DesignConfigResources.strings.cmn_missing_expression + sfx; } }
        /// <summary>
        /// In the placeholder forms the angle brackets sit outside the debug markers, so with
        /// LanguageDebug set the result is "&lt;[C:" + text + "]&gt;", and in token mode it is
        /// "&lt;[cmn_missing_expression]&gt;". It reads the same resource entry as
        /// Missing_Expression, so the two show the same words and differ only by the brackets.
        /// </summary>
        public static string Missing_Expression_PlaceHolder { get { if (LanguageToken) return "<[cmn_missing_expression]>"; else return "<" + pfx + DesignConfigResources.strings.cmn_missing_expression + sfx + ">"; } }
        /// <summary>
        /// Each placeholder getter builds a new string on every read. A placeholder stored earlier
        /// matches a later read under string equality only if LanguageToken, LanguageDebug and the
        /// resource text are all unchanged in between.
        /// </summary>
        public static string Missing_Variable_PlaceHolder { get { if (LanguageToken) return "<[cmn_missing_variable]>"; else return "<" + pfx + DesignConfigResources.strings.cmn_missing_variable + sfx + ">"; } }
        public static string Missing_Property_PlaceHolder { get { if (LanguageToken) return "<[cmn_missing_property]>"; else return "<" + pfx + DesignConfigResources.strings.cmn_missing_property + sfx + ">"; } }
        public static string Missing_Member_PlaceHolder { get { if (LanguageToken) return "<[cmn_missing_member]>"; else return "<" + pfx + DesignConfigResources.strings.cmn_missing_member + sfx + ">"; } }
        public static string Missing_Feature_PlaceHolder { get { if (LanguageToken) return "<[cmn_missing_feature]>"; else return "<" + pfx + DesignConfigResources.strings.cmn_missing_feature + sfx + ">"; } }
        /// <summary>
        /// Same bracket layout as the other placeholders: angle brackets outermost, then the debug
        /// markers, then the resource text.
        /// </summary>
        public static string Missing_Model_PlaceHolder { get { if (LanguageToken) return "<[cmn_missing_model]>"; else return "<" + pfx + DesignConfigResources.strings.cmn_missing_model + sfx + ">"; } }
        public static string Missing_FileName_PlaceHolder { get { if (LanguageToken) return "<[cmn_missing_filename]>"; else return "<" + pfx + DesignConfigResources.strings.cmn_missing_filename + sfx + ">"; } }
        public static string Missing_Conditions_PlaceHolder { get { if (LanguageToken) return "<[cmn_missing_conditions]>"; else return "<" + pfx + DesignConfigResources.strings.cmn_missing_conditions + sfx + ">"; } }
        public static string Missing_TruthMappings_PlaceHolder { get { if (LanguageToken) return "<[cmn_missing_truthMappings]>"; else return "<" + pfx + DesignConfigResources.strings.cmn_missing_truthMappings + sfx + ">"; } }
        public static string Missing_Data_PlaceHolder { get { if (LanguageToken) return "<[cmn_missing_data]>"; else return "<" + pfx + DesignConfigResources.strings.cmn_missing_data + sfx + ">"; } }
        public static string Missing_Parameter_PlaceHolder { get { if (LanguageToken) return "<[cmn_missing_parameters]>"; else return "<" + pfx + DesignConfigResources.strings.cmn_missing_parameter + sfx + ">"; } }
        /// <summary>
        /// SelectModel and SelectValue return prompt text with no format items in token form.
        /// </summary>
        public static string SelectModel { get { if (LanguageToken) return "[cmn_selectModel]"; else return pfx + DesignConfigResources.strings.cmn_selectModel + sfx; } }
        public static string SelectValue { get { if (LanguageToken) return "[cmn_selectValue]"; else return pfx + DesignConfigResources.strings.cmn_selectValue + sfx; } }
        public static string Variable { get { if (LanguageToken) return "[cmn_variable]"; else return pfx + DesignConfigResources.strings.cmn_variable + sfx; } }
        public static string Variables { get { if (LanguageToken) return "[cmn_variables]"; else return pfx + DesignConfigResources.strings.cmn_variables + sfx; } }
        public static string Property { get { if (LanguageToken) return "[cmn_property]"; else return pfx + DesignConfigResources.strings.cmn_property + sfx; } }
        public static string Properties { get { if (LanguageToken) return "[cmn_properties]"; else return pfx + DesignConfigResources.strings.cmn_properties + sfx; } }
        public static string Undo { get { if (LanguageToken) return "[cmn_undo]"; else return pfx + DesignConfigResources.strings.cmn_undo + sfx; } }
        public static string Required { get { if (LanguageToken) return "[cmn_required]"; else return pfx + DesignConfigResources.strings.cmn_required + sfx; } }
        /// <summary>
        /// Req reads its own resource entry, so its text is independent of Required even though the
        /// two getters have the same shape.
        /// </summary>
        public static string Req { get { if (LanguageToken) return "[cmn_req]"; else return pfx + DesignConfigResources.strings.cmn_req + sfx; } }
        public static string Check { get { if (LanguageToken) return "[cmn_check]"; else return pfx + DesignConfigResources.strings.cmn_check + sfx; } }
        public static string Add { get { if (LanguageToken) return "[cmn_add]"; else return pfx + DesignConfigResources.strings.cmn_add + sfx; } }
        /// <summary>
        /// CheckRules and CheckRulesOk use separate keys, so the token form shows which of the two
        /// was displayed.
        /// </summary>
        public static string CheckRules { get { if (LanguageToken) return "[cmn_checkrules]"; else return pfx + DesignConfigResources.strings.cmn_checkrules + sfx; } }
        public static string CheckRulesOk { get { if (LanguageToken) return "[cmn_checkrules_ok]"; else return pfx + DesignConfigResources.strings.cmn_checkrules_ok + sfx; } }
        /// <summary>
        /// A format template. Its token form ends in " {0},{1}", so a caller's string.Format still
        /// has two slots to fill: the arguments "a" and "b" give "[cmn_maxSizeExceeded] a,b".
        /// Passing fewer than two arguments with the token form makes string.Format throw
        /// FormatException. In resource mode the format items come only from the resource text,
        /// which the debug markers wrap without altering.
        /// </summary>
        public static string FileExceedMaxSize { get { if (LanguageToken) return "[cmn_maxSizeExceeded] {0},{1}"; else return pfx + DesignConfigResources.strings.cmn_maxSizeExceeded + sfx; } }
        /// <summary>
        /// Same two-slot token layout as FileExceedMaxSize, so callers must supply at least two
        /// format arguments when token mode is on.
        /// </summary>
        public static string ResourceIsUsedBy { get { if (LanguageToken) return "[cmn_resourceIsUsedBy] {0},{1}"; else return pfx + DesignConfigResources.strings.cmn_resourceIsUsedBy + sfx; } }

        /// <summary>
        /// The token form has a single {0}. Here and in License_CantAcquire one format argument is
        /// enough, while License_Expired and License_Mismatch need two.
        /// </summary>
        public static string License_Unavailable { get { if (LanguageToken) return "[cmn_licUnavailable] {0}"; else return pfx + DesignConfigResources.strings.cmn_licUnavailable + sfx; } }
        public static string License_Expired { get { if (LanguageToken) return "[cmn_licExpired] {0},{1}"; else return pfx + DesignConfigResources.strings.cmn_licExpired + sfx; } }
        public static string License_Mismatch { get { if (LanguageToken) return "[cmn_licMismatch] {0},{1}"; else return pfx + DesignConfigResources.strings.cmn_licMismatch + sfx; } }
        /// <summary>
        /// Basic, Standard and Advanced are plain labels with no format items in token form.
        /// </summary>
        public static string License_Basic { get { if (LanguageToken) return "[cmn_lic_basic]"; else return pfx + DesignConfigResources.strings.cmn_lic_basic + sfx; } }
        public static string License_Standard { get { if (LanguageToken) return "[cmn_lic_standard]"; else return pfx + DesignConfigResources.strings.cmn_lic_standard + sfx; } }
        public static string License_Advanced { get { if (LanguageToken) return "[cmn_lic_advanced]"; else return pfx + DesignConfigResources.strings.cmn_lic_advanced + sfx; } }
        public static string License_CantAcquire { get { if (LanguageToken) return "[cmn_lic_cant_acquire] {0}"; else return pfx + DesignConfigResources.strings.cmn_lic_cant_acquire + sfx; } }
        /// <summary>
        /// License_Release, License_Switch and License_Released take no format arguments in token
        /// form; extra arguments passed to string.Format are simply ignored.
        /// </summary>
        public static string License_Release { get { if (LanguageToken) return "[cmn_lic_release]"; else return pfx + DesignConfigResources.strings.cmn_lic_release + sfx; } }
        public static string License_Switch { get { if (LanguageToken) return "[cmn_lic_switch]"; else return pfx + DesignConfigResources.strings.cmn_lic_switch + sfx; } }
        public static string License_Released { get { if (LanguageToken) return "[cmn_lic_released]"; else return pfx + DesignConfigResources.strings.cmn_lic_released + sfx; } }

        /// <summary>
        /// Warning, Error, Completed and Aborted are plain captions with no format items in either
        /// the token or the debug form.
        /// </summary>
        public static string Warning { get { if (LanguageToken) return "[cmn_warning]"; else return pfx + DesignConfigResources.strings.cmn_warning + sfx; } }
        public static string Error { get { if (LanguageToken) return "[cmn_error]"; else return pfx + DesignConfigResources.strings.cmn_error + sfx; } }
        public static string Completed { get { if (LanguageToken) return "[cmn_completed]"; else return pfx + DesignConfigResources.strings.cmn_completed + sfx; } }
        public static string Aborted { get { if (LanguageToken) return "[cmn_aborted]"; else return pfx + DesignConfigResources.strings.cmn_aborted + sfx; } }

        /// <summary>
        /// NotFound_Document is the only property in this group without a {0} in its token form;
        /// every other NotFound property below expects one format argument.
        /// </summary>
        public static string NotFound_Document { get { if (LanguageToken) return "[cmn_notFound_document]"; else return pfx + DesignConfigResources.strings.cmn_notFound_document + sfx; } }
        public static string NotFound_Feature { get { if (LanguageToken) return "[cmn_notFound_feat] {0}"; else return pfx + DesignConfigResources.strings.cmn_notFound_feat + sfx; } }
        public static string NotFound_Foa { get { if (LanguageToken) return "[cmn_notFound_foa] {0}"; else return pfx + DesignConfigResources.strings.cmn_notFound_foa + sfx; } }
        public static string NotFound_Alternate { get { if (LanguageToken) return "[cmn_notFound_alternate] {0}"; else return pfx + DesignConfigResources.strings.cmn_notFound_alternate + sfx; } }
        /// <summary>
        /// Like its neighbours, this token form carries one slot, so a call such as
        /// string.Format(NotFound_Resource, "x") yields "[cmn_notFound_resource] x" in token mode.
        /// </summary>
        public static string NotFound_Resource { get { if (LanguageToken) return "[cmn_notFound_resource] {0}"; else return pfx + DesignConfigResources.strings.cmn_notFound_resource + sfx; } }
        public static string NotFound_Material { get { if (LanguageToken) return "[cmn_notFound_material] {0}"; else return pfx + DesignConfigResources.strings.cmn_notFound_material + sfx; } }
        public static string NotFound_Facestyle { get { if (LanguageToken) return "[cmn_notFound_facestyle] {0}"; else return pfx + DesignConfigResources.strings.cmn_notFound_facestyle + sfx; } }
        public static string NotFound_ReplaceFile { get { if (LanguageToken) return "[cmn_notFound_replaceFile] {0}"; else return pfx + DesignConfigResources.strings.cmn_notFound_replaceFile + sfx; } }
        public static string NotFound_Prop { get { if (LanguageToken) return "[cmn_notFound_prop] {0}"; else return pfx + DesignConfigResources.strings.cmn_notFound_prop + sfx; } }
        public static string NotFound_Var { get { if (LanguageToken) return "[cmn_notFound_var] {0}"; else return pfx + DesignConfigResources.strings.cmn_notFound_var + sfx; } }

        /// <summary>
        /// Enter_Length and Enter_Angle each carry one {0} in token form. Enter_Number carries
        /// none, so any argument formatted into it is dropped.
        /// </summary>
        public static string Enter_Length { get { if (LanguageToken) return "[cmn_enter_length] {0}"; else return pfx + DesignConfigResources.strings.cmn_enter_length + sfx; } }
        public static string Enter_Angle { get { if (LanguageToken) return "[cmn_enter_angle] {0}"; else return pfx + DesignConfigResources.strings.cmn_enter_angle + sfx; } }
        public static string Enter_Number { get { if (LanguageToken) return "[cmn_enter_number]"; else return pfx + DesignConfigResources.strings.cmn_enter_number + sfx; } }
        public static string Material { get { if (LanguageToken) return "[cmn_material]"; else return pfx + DesignConfigResources.strings.cmn_material + sfx; } }
        public static string Style { get { if (LanguageToken) return "[cmn_style]"; else return pfx + DesignConfigResources.strings.cmn_style + sfx; } }

        /// <summary>
        /// Compiler_Warnings and Exception_occurred have no format items in token form; any details
        /// must be appended by the caller.
        /// </summary>
        public static string Compiler_Warnings { get { if (LanguageToken) return "[cmn_compiler_warnings]"; else return pfx + DesignConfigResources.strings.cmn_compiler_warnings + sfx; } }
        public static string Exception_occurred { get { if (LanguageToken) return "[cmn_exception_occurred]"; else return pfx + DesignConfigResources.strings.cmn_exception_occurred + sfx; } }
        public static string Help { get { if (LanguageToken) return "[cmn_help]"; else return pfx + DesignConfigResources.strings.cmn_help + sfx; } }
        /// <summary>
        /// The resource key here uses underscores, cmn_dirs_not_allowed, unlike the camel-case
        /// property name, so searching the resources by property name will not find it.
        /// </summary>
        public static string Dirs_NotAllowed { get { if (LanguageToken) return "[cmn_dirs_not_allowed]"; else return pfx + DesignConfigResources.strings.cmn_dirs_not_allowed + sfx; } }

        /// <summary>
        /// Visibility, Selection and Back are plain captions with no format items.
        /// </summary>
        public static string Visibility { get { if (LanguageToken) return "[cmn_visibility]"; else return pfx + DesignConfigResources.strings.cmn_visibility + sfx; } }
        public static string Selection { get { if (LanguageToken) return "[cmn_selection]"; else return pfx + DesignConfigResources.strings.cmn_selection + sfx; } }
        public static string Back { get { if (LanguageToken) return "[cmn_back]"; else return pfx + DesignConfigResources.strings.cmn_back + sfx; } }
		
        /// <summary>
        /// Copy, CopyGroup and Paste each read a separate resource entry, so changing one
        /// translation leaves the others untouched.
        /// </summary>
        public static string Copy { get { if (LanguageToken) return "[cmn_copy]"; else return pfx + DesignConfigResources.strings.cmn_copy + sfx; } }
		public static string CopyGroup { get { if (LanguageToken) return "[cmn_copygroup]"; else return pfx + DesignConfigResources.strings.cmn_copygroup + sfx; } }
        public static string Paste { get { if (LanguageToken) return "[cmn_paste]"; else return pfx + DesignConfigResources.strings.cmn_paste + sfx; } }
	
        /// <summary>
        /// The last group follows the same two-branch pattern, and none of its token forms contains
        /// a format item.
        /// </summary>
        public static string Suppressed { get { if (LanguageToken) return "[cmn_suppressed]"; else return pfx + DesignConfigResources.strings.cmn_suppressed + sfx; } }
        public static string Functions { get { if (LanguageToken) return "[cmn_functions]"; else return pfx + DesignConfigResources.strings.cmn_functions + sfx; } }
        public static string Validate { get { if (LanguageToken) return "[cmn_validate]"; else return pfx + DesignConfigResources.strings.cmn_validate + sfx; } }		
        /// <summary>
        /// From is a plain caption with no format items, like the rest of this group.
        /// </summary>
        public static string From { get { if (LanguageToken) return "[cmn_from]"; else return pfx + DesignConfigResources.strings.cmn_from + sfx; } }		
		
    }
}
