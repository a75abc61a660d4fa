/*
 * Builds the HTML markup for an input form from a DataModel's input fields, and builds standalone
 * HTML pages that list errors. CreateHtmlForm walks the ordered inputs and looks up each field's
 * visibility and initial value in the form state. CreateHtmlForField then dispatches on the
 * control type to a textbox, checkbox, dropdown or radio builder, and some of these delegate
 * further by value count or by whether the values carry images. Each builder fills a verbatim
 * template in a fixed order: its own placeholders first, then InjectInvalidValue and
 * InjectHtmlImageAndTooltip, and finally ReplaceEngine for the shared placeholders. Fragments that
 * still contain {NAME} must therefore be inserted before ReplaceEngine runs. The two static unit
 * fields are shared state that is read whenever a length or angle placeholder is built.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin;
using GardeFen.DesignConfigAddin.Models;
using System.Linq;
using GardeFen.DesignConfigAddin.Engine;
using System.Collections.Concurrent;
using GardeFen.VisualBasic.Utility;

namespace GardeFen.Managers
{
    /// <summary>
    /// Every member is static, and the only state is the two unit fields, so the builders can be
    /// called in any order once those fields are set.
    /// </summary>
    public static class HtmlInputManager
    {
        /// <summary>
        /// Length unit whose description goes into the placeholder of length textboxes. This class
        /// only reads it, so callers must assign it before rendering length fields; otherwise the
        /// placeholder shows whatever value the field currently holds.
        /// </summary>
        public static SE_UOM_Length lUnitDef;
        /// <summary>
        /// Angle unit used the same way for angle textboxes. It is only read here, so it must also
        /// be assigned before angle fields are rendered.
        /// </summary>
        public static SE_UOM_Angle aUnitDef;

        /// <summary>
        /// Concatenates the markup of every input in InputsOrdered order, puts a newline after each
        /// one and closes with a horizontal rule. An empty model therefore yields just
        /// "&lt;HR&gt;". The visibility flag ends up in rd-initvis. The initial value is passed to
        /// the builders, which only use it to choose a dynamic image; none of them writes it into
        /// the control.
        /// </summary>
        public static string CreateHtmlForm(DataModel data, Dictionary<string, WebFormFieldState> formState)
        {
            string HTML = "";
            foreach (InputField fld in data.InputsOrdered())
            {
                // formState needs an entry keyed by each field's variabilized name, which is also
                // the element id and name. The Dictionary indexer throws KeyNotFoundException when
                // a field has no entry.
                WebFormFieldState vis = formState[fld.VariabilizedName()];
                var visible = vis.Visibile;
                string value = vis.InitialValue;
                HTML += (CreateHtmlForField(data, fld, visible, value));
                HTML += Environment.NewLine;
            }
            HTML += "<HR>";
            return HTML;
        }

        /// <summary>
        /// Picks the builder from ControlType. An unrecognised type yields a message block in place
        /// of the field rather than an exception, so the remaining fields still render.
        /// </summary>
        public static string CreateHtmlForField(DataModel data, InputField field, bool visible, string value)
        {
            switch (field.ControlType)
            {
                case InputField.EFieldControlType.textbox:
                    return CreateHtmlTextbox(data, field, visible, value);
                case InputField.EFieldControlType.checkbox:
                    return CreateHtmlCheckbox(data, field, visible, value);
                case InputField.EFieldControlType.dropdown:
                    return CreateHtmlDropdown(data, field, visible, value);
                case InputField.EFieldControlType.radios:
                    return CreateHtmlRadios(data, field, visible, value);
                default:
                    return CreateHtmlRaw("Unsupported type for field " + field.Name);
            }
        }

        /// <summary>
        /// Wraps a message in the same form-group div that fields use. The message is inserted as
        /// given, so any markup in it is rendered. Used for unsupported control types and for
        /// conflicting tags.
        /// </summary>
        public static string CreateHtmlRaw(string message)
        {
            string HTML = @"  
                <div class=""form-group form-field"">
                    {MSG}
                </div>";
            HTML = HTML.Replace("{MSG}", message);
            return HTML;
        }

        #region Textbox

        /// <summary>
        /// Builds a text, number or textarea input. Steps: fill the base template, resolve the
        /// tag-driven extras (measure or model-pick button, multiline, step), choose the type and
        /// format attributes from the data type, pick the placeholder from the unit type, add the
        /// image and tooltip, and finish with ReplaceEngine. If both the measure and model-pick
        /// tags are present, it returns an error block instead.
        /// </summary>
        public static string CreateHtmlTextbox(DataModel data, InputField field, bool visible, string value)
        {
            // names
            string name = field.VariabilizedName();
            string uitp = field.ControlType.ToString();
            string datp = field.DataType.ToString();
            // rd-initvis and rd-initreq hold the initial visibility and required flags as the
            // literal strings true or false on the wrapper div.
            string ivis = visible ? "true" : "false";
            string ireq = field.Required ? "true" : "false";
            // When no label is set, the field name is shown instead; every builder uses this same
            // fallback.
            string labl = string.IsNullOrEmpty(field.Label) ? field.Name : field.Label;
            string desc = field.Description;  // html code
            string imgn = "";                 // html code
            string type = "text";
            string plhd = "";
            string frmt = "";
            // The inline handler passes the field's name, so the page script receives which field
            // changed. It is cleared below for read-only fields.
            string evnt = "onChange('" + name + "');";
            string reqr = field.Required ? "required" : "";

            // A (READONLY) tag appends readonly after any required attribute, giving "required
            // readonly" for a required field. It also empties the change handler, so the field
            // raises no onChange call.
            if (field.Options.IsTagInString("(READONLY)"))
            {
                reqr += " readonly";
                evnt = "";
            }

            // {CLST} sits right after the opening tag's closing bracket and {FBTN} comes after it.
            // This puts a textarea's closing tag and the optional action button inside the
            // input-group div, next to the control.
            string HTML = @"
                <div class=""form-group form-field"" rd-field=""{NAME}"" rd-uitype=""{UITP}"" rd-datatype=""{DATP}"" rd-initvis=""{IVIS}"" rd-initreq=""{IREQ}"">{DESC}{IMGN}
                    <label for=""{NAME}"" class=""field-label"">{LABL}</label>
                    <div class=""input-group"">
                          <input type=""{TYPE}"" {FRMT} class=""form-control"" id=""{NAME}"" placeholder=""{PLHD}"" name=""{NAME}"" onchange=""{EVNT}"" {REQR}>{CLST}{FBTN}
                    </div>
                    <div class=""invalid-feedback"">
                        {VALMSG}
                    </div>
                </div>";

            // Fills {VALMSG} with the localized invalid-value text before any other placeholder is
            // touched.
            InjectInvalidValue(ref HTML);

            #region Create specific html for textbox

            // Defaults are a step of "any" for doubles and 1 for integers. space starts as null,
            // so if it is non-null after the (STEP= decode, the tag supplied a step and that step
            // replaces whichever default applies.
            var step = "any";
            var intSpace = "1";
            string space = null;
            field.Options.DecodeTagInString("(STEP=", ref space);

            string uomc = string.Empty;
            string btip = string.Empty;

            // (MEASURE)
            bool mdim = field.HasOption(Const.Tag_Input_MEASURE);
            // (MODELPICK)
            bool mpick = field.HasOption(Const.Tag_Input_MODELPICK);
            // (MULTILINE)
            int iMultiline = field.Options.DegodeTagInString_Int(Const.Tag_Input_MULTILINE);

            // Both tags supply the trailing button, so they are rejected together and the field
            // renders only as an error message.
            if (mdim && mpick)
                return CreateHtmlRaw("Cannot use (MEASURE) and " +
                    "(MODELPICK) tags at the same time for field " + field.Name);

            // Measure button. The tooltip joins two localized lines with &#10;, a newline
            // character reference inside the title attribute.
            if (mdim)
            {
                var sDim = LanguageManager.LNG("web_measure_tip1", "Click to measure a length");
                var sAng = LanguageManager.LNG("web_measure_tip2", "Click to measure an angle");
                var sClr = LanguageManager.LNG("web_measure_tip3", "Click to clear value");
                btip = sDim + "&#10;" + sClr;

                // The event code depends on the unit type: length fields fire MEASURE_DIM with
                // dim.png, and angle fields fire MEASURE_ANG with ang.png. {BTIP} is filled after
                // the tag handling, and the button's {NAME} is filled later by ReplaceEngine.
                switch (field.UomType)
                {
                    case InputField.EFieldUomType.length:
                        uomc = @"<button type=""button"" class=""field-button"" title = ""{BTIP}"" onclick=""fire_event_button('BTN:MEASURE_DIM:{NAME}');""><img class=""field-button-img"" src=""dim.png""/></button>";
                        break;
                    case InputField.EFieldUomType.angle:
                        btip = sAng + "&#10;" + sClr;
                        btip = "Click to pick an angle&#10;CTRL+Click to clear value";
                        uomc = @"<button type=""button"" class=""field-button"" title = ""{BTIP}"" onclick=""fire_event_button('BTN:MEASURE_ANG:{NAME}');""><img class=""field-button-img"" src=""ang.png""/></button>";
                        break;
                    default:
                        // Fields whose unit is neither length nor angle get the same dimension
                        // button, but with the disabled attribute, so clicking it fires no event.
                        uomc = @"<button type=""button"" class=""field-button"" title = ""{BTIP}"" onclick=""fire_event_button('BTN:MEASURE_DIM:{NAME}');"" disabled><img class=""field-button-img"" src=""dim.png""/></button>";
                        break;
                }
            }

            string closure;

            closure = "";
            // For a positive multiline count, for example 3, the text "<input type="{TYPE}" " is
            // swapped for "<textarea rows="3"". rd-uitype becomes textarea and {CLST} closes the
            // element. With 0 or less the input stays and {CLST} is emptied. This must happen
            // before ReplaceEngine, because once {TYPE} is filled the search text no longer
            // matches.
            if (iMultiline > 0)
            {
                uitp = "textarea";
                closure = "</textarea>";
                HTML = HTML.Replace(@"<input type=""{TYPE}"" ", string.Format(@"<textarea rows=""{0}""", iMultiline));
            }
            HTML = HTML.Replace("{CLST}", closure);

            // Model pick adds the model-picker class to the control and supplies the button. A
            // multiline field gets the MODEL_PICK_MULTI button and a single-line field gets
            // MODEL_PICK. Both tags together already returned above, so there is never a measure
            // button to replace here.
            if (mpick)
            {
                HTML = HTML.Replace("class=\"form-control\"", "class=\"form-control model-picker\"");
                var sPck = LanguageManager.LNG("web_modelpick_tip1", "Click to pick a single model");
                var sPmu = LanguageManager.LNG("web_modelpick_tip2", "Click to pick multiple models");
                var sClr = LanguageManager.LNG("web_modelpick_tip3", "CTRL+Click to clear selection");

                if (iMultiline > 0)
                {
                    btip = sPmu + "&#10;" + sClr;
                    uomc = @"<button type=""button"" class=""field-button"" title = ""{BTIP}"" onclick=""fire_event_button('BTN:MODEL_PICK_MULTI:{NAME}');""><img class=""field-button-img"" src=""mod.png""/></button>";
                }
                else
                {
                    btip = sPck + "&#10;" + sClr;
                    uomc = @"<button type=""button"" class=""field-button"" title = ""{BTIP}"" onclick=""fire_event_button('BTN:MODEL_PICK:{NAME}');""><img class=""field-button-img"" src=""mod.png""/></button>";
                }
            }

            // {BTIP} is filled inside the button first. When neither tag is set, uomc and btip are
            // empty and {FBTN} simply disappears. The button's own {NAME} is left for
            // ReplaceEngine, which is why {FBTN} has to be inserted before that final pass.
            uomc = uomc.Replace("{BTIP}", btip);
            HTML = HTML.Replace("{FBTN}", uomc);

            // Numeric data types switch the control to type number. Example: an integer field with
            // (STEP=5) gets min="0" step="5" and the isNumber keypress filter, while a double with
            // no step tag gets step="any". Other data types keep type text and have no format
            // attributes.
            switch (field.DataType)
            {
                case InputField.EFieldDataType.@double:
                    if (space != null) step = space;
                    type = "number";
                    frmt = "step=\"" + step + "\"";
                    break;
                case InputField.EFieldDataType.integer:
                    if (space != null) intSpace = space;
                    type = "number";
                    frmt = "min=\"0\" step=\"" + intSpace + "\" onkeypress=\"return isNumber(event);\"";
                    break;
            }

            // The allow-units tag clears both values, so the control gets an empty type, which
            // browsers treat as text. The min, step and keypress restrictions chosen above are
            // then not applied.
            if (field.Options.SafeContains(Const.Tag_Input_ALLOWUOM))
            {
                type = "";
                frmt = "";
            }

            // The placeholder comes from the unit type. Length and angle formats take the
            // description of the current static unit. A field with no unit gets a placeholder only
            // when it is an integer, so a unitless double shows none.
            switch (field.UomType)
            {
                case InputField.EFieldUomType.length:
                    plhd = string.Format(CommonStrings.Enter_Length, lUnitDef.GetDescriptionFromEnum());
                    break;
                case InputField.EFieldUomType.angle:
                    plhd = string.Format(CommonStrings.Enter_Angle, aUnitDef.GetDescriptionFromEnum());
                    break;
                case InputField.EFieldUomType.none:
                    // Integer data type is the only case with no unit that produces placeholder
                    // text.
                    if (field.DataType == InputField.EFieldDataType.integer)
                        plhd = CommonStrings.Enter_Number;
                    break;
            }

            #endregion // Create specific html for textbox

            // Must run before ReplaceEngine. It fills imgn and, when the field has an image, moves
            // the description into the image tooltip and empties desc, which gives {DESC} and
            // {IMGN} their final text.
            InjectHtmlImageAndTooltip(data, field, value, ref imgn, ref desc);

            return ReplaceEngine(HTML, name, uitp, datp, labl, desc, imgn, plhd, type, frmt, evnt, reqr, ivis, ireq);
        }
        #endregion // Textbox

        #region Checkbox

        /// <summary>
        /// Chooses the checkbox layout from the values. No values gives a single box worth "true".
        /// Exactly one value gives a switch carrying that value. Exactly two values on a boolean
        /// field give a pair of radio buttons. Anything else, including two values on a non-boolean
        /// field, goes to the multi-value layout.
        /// </summary>
        public static string CreateHtmlCheckbox(DataModel data, InputField field, bool visible, string value)
        {
            if (field.HasValues())
            {
                // Example: two values on a string field fail the boolean test and fall through to
                // CreateHtmlCheckbox_Multivalue.
                if (field.Values.Count == 1)
                    // checkbox (with one explicit value)
                    return CreateHtmlCheckbox_Singlevalue(data, field, visible, value);

                else if (field.Values.Count == 2 &&  // checkbox (true/false values)
                   field.DataType == InputField.EFieldDataType.boolean)
                    return CreateHtmlCheckbox_Doublevalue(data, field, visible, value);

                // checkboxes (more than two values)
                else return CreateHtmlCheckbox_Multivalue(data, field, visible, value);
            }
            
            // names
            string name = field.VariabilizedName();
            string uitp = field.ControlType.ToString();
            string datp = field.DataType.ToString();
            string ivis = visible ? "true" : "false";
            string ireq = field.Required ? "true" : "false";
            string labl = string.IsNullOrEmpty(field.Label) ? field.Name : field.Label;
            string desc = field.Description;  // html code
            string imgn = "";                 // html code
            string type = "checkbox";
            string plhd = "";
            string frmt = "";
            string evnt = "onChange('" + name + "');";
            // No required attribute is written for a plain checkbox; Required appears only in
            // rd-initreq.
            string reqr = "";

            // When checked, the box carries the value "true"; HTML reports no value at all for an
            // unchecked checkbox.
            string HTML = @"
                <div class=""form-check form-field"" rd-field=""{NAME}"" rd-uitype=""{UITP}"" rd-datatype=""{DATP}"" rd-initvis=""{IVIS}"" rd-initreq=""{IREQ}"">{DESC}{IMGN}
                    <label class=""form-check-label field-label"">
				    <input type=""{TYPE}"" class=""form-check-input"" id=""{NAME}"" name=""{NAME}"" value=""true"" onchange=""{EVNT}"">
                    {LABL}</label>
                    <div class=""invalid-feedback"">
                        {VALMSG}
                    </div>
                </div>";

            InjectInvalidValue(ref HTML);
            InjectHtmlImageAndTooltip(data, field, value, ref imgn, ref desc);

            return ReplaceEngine(HTML, name, uitp, datp, labl, desc, imgn, plhd, type, frmt, evnt, reqr, ivis, ireq);
        }

        /// <summary>
        /// Renders a labelled switch whose single checkbox carries the field's only value. {LABEL},
        /// which is distinct from {LABL}, shows that value's prompt and falls back to the value
        /// itself.
        /// </summary>
        public static string CreateHtmlCheckbox_Singlevalue(DataModel data, InputField field, bool visible, string value)
        {
            // names
            string name = field.VariabilizedName();
            string uitp = field.ControlType.ToString();
            string datp = field.DataType.ToString();
            string ivis = visible ? "true" : "false";
            string ireq = field.Required ? "true" : "false";
            string labl = string.IsNullOrEmpty(field.Label) ? field.Name : field.Label;
            string desc = field.Description;  // html code
            string imgn = "";                 // html code
            string type = "checkbox";
            string plhd = "";
            string frmt = "";
            string evnt = "onChange('" + name + "');";
            string reqr = "";

            string HTML = @"
                <div class=""form-check form-switch form-field"" rd-field=""{NAME}"" rd-uitype=""{UITP}"" rd-datatype=""{DATP}"" rd-initvis=""{IVIS}"" rd-initreq=""{IREQ}"">{DESC}{IMGN}
				    <label class=""check-label field-label"">{LABL}</label><BR>
                    <label class=""form-check-label"">
                        <input type=""checkbox"" class=""form-check-input"" id=""{NAME}"" name=""{NAME}"" value=""{VALUE}"" onchange=""{EVNT}"">{LABEL}
                    </label>
                    <div class=""invalid-feedback"">
                        {VALMSG}
                    </div>
                    <BR>
			    </div>";

            InjectInvalidValue(ref HTML);

            // Values[0] is the only entry here. The casts to string require Value to be a string
            // or null; any other type throws InvalidCastException.
            FieldValue fv = field.Values[0];
            HTML = HTML.Replace("{VALUE}", (string)fv.Value);
            HTML = HTML.Replace("{LABEL}", string.IsNullOrEmpty(fv.Prompt) ? (string)fv.Value : fv.Prompt);

            // The {VALUE} and {LABEL} placeholders are filled before this call, so ReplaceEngine
            // only needs to handle the shared ones.
            InjectHtmlImageAndTooltip(data, field, value, ref imgn, ref desc);

            return ReplaceEngine(HTML, name, uitp, datp, labl, desc, imgn, plhd, type, frmt, evnt, reqr, ivis, ireq);
        }

        /// <summary>
        /// Although it is reached through the checkbox path, this renders two radio buttons that
        /// share one name, so exactly one of the two values can be chosen. Their ids get _1 and _2
        /// suffixes to stay distinct. Each prompt is used directly as its label.
        /// </summary>
        public static string CreateHtmlCheckbox_Doublevalue(DataModel data, InputField field, bool visible, string value)
        {
            // names
            string name = field.VariabilizedName();
            string uitp = field.ControlType.ToString();
            string datp = field.DataType.ToString();
            string ivis = visible ? "true" : "false";
            string ireq = field.Required ? "true" : "false";
            string labl = string.IsNullOrEmpty(field.Label) ? field.Name : field.Label;
            string desc = field.Description;  // html code
            string imgn = "";                 // html code
            string type = "checkbox";
            string plhd = "";
            string frmt = "";
            string evnt = "onChange('" + name + "');";
            string reqr = "";

            string HTML = @"
                <div class=""form-check form-switch form-field"" rd-field=""{NAME}"" rd-uitype=""{UITP}"" rd-datatype=""{DATP}"" rd-initvis=""{IVIS}"" rd-initreq=""{IREQ}"">{DESC}{IMGN}
                    <label class=""check-label field-label"">{LABL}</label><BR>
                    <div class=""form-check-inline"">
                        <label class=""form-check-label"">
                            <input type=""radio"" class=""form-check-input"" id=""{NAME}_1"" name=""{NAME}"" value=""{VALUE1}"" onchange=""{EVNT}"">{LABEL1}
                        </label>
                    </div>
                    <div class=""form-check form-check-inline"">
                        <label class=""form-check-label"">
                            <input type=""radio"" class=""form-check-input"" id=""{NAME}_2"" name=""{NAME}"" value=""{VALUE2}"" onchange=""{EVNT}"">{LABEL2}
                        </label>
                    </div>
                    <div class=""invalid-feedback"">
                        {VALMSG}
                    </div>
			    </div>";

            InjectInvalidValue(ref HTML);

            // The caller only comes here with exactly two values, so both indexes exist, and
            // Values[0] is shown first.
            FieldValue fv1 = field.Values[0];
            FieldValue fv2 = field.Values[1];

            HTML = HTML.Replace("{VALUE1}", (string)fv1.Value);
            HTML = HTML.Replace("{LABEL1}", fv1.Prompt);

            HTML = HTML.Replace("{VALUE2}", (string)fv2.Value);
            HTML = HTML.Replace("{LABEL2}", fv2.Prompt);

            InjectHtmlImageAndTooltip(data, field, value, ref imgn, ref desc);

            return ReplaceEngine(HTML, name, uitp, datp, labl, desc, imgn, plhd, type, frmt, evnt, reqr, ivis, ireq);
        }

        /// <summary>
        /// Renders one checkbox per value. They all share the field name, so several can be
        /// selected together, and they are laid out in a grid set by (COLS=n) tags, one column by
        /// default. Value lists that have images go to the image variant.
        /// </summary>
        public static string CreateHtmlCheckbox_Multivalue(DataModel data, InputField field, bool visible, string value)
        {
            if (field.HasImages())
                return CreateHtmlCheckbox_WithImages(data, field, visible, value);

            // names
            string name = field.VariabilizedName();
            string uitp = field.ControlType.ToString();
            string datp = field.DataType.ToString();
            string ivis = visible ? "true" : "false";
            string ireq = field.Required ? "true" : "false";
            string labl = string.IsNullOrEmpty(field.Label) ? field.Name : field.Label;
            string desc = field.Description;  // html code
            string imgn = "";                 // html code
            string type = "checkbox";
            string plhd = "";
            string frmt = "";
            // evnt stays empty because this template has no {EVNT}. Each checkbox carries its own
            // onChange call, built in the loop.
            string evnt = "";
            string reqr = "";

            string HTML = @"
                <div class=""container-fluid form-check form-switch form-field"" rd-field=""{NAME}"" rd-uitype=""{UITP}"" rd-datatype=""{DATP}"" rd-initvis=""{IVIS}"" rd-initreq=""{IREQ}"">{DESC}{IMGN}
				    <label class=""row check-label field-label"">{LABL}</label>
                    <div class=""{COLS}"">
                        {RADIOS}
                        <div class=""invalid-feedback"">
                            {VALMSG}
                        </div>
                    </div>
			    </div>";

            InjectInvalidValue(ref HTML);
            // Plain checkbox groups use one column when no (COLS=n) tag is present.
            UpdateCOLS(ref HTML, field.Options, "form-check-grid-1");

            // count numbers the ids from 1. For a variabilized name Size, the ids are Size_1,
            // Size_2 and so on, while name stays Size on every box.
            var sRadios = "";
            var count = 1;
            foreach (FieldValue fv in field.Values)
            {
                string radio = "";
                radio += @"       <label class=""form-check-label"">";
                radio += @"           <input type=""checkbox"" class=""form-check-input"" id=""{ID}"" name=""{NAME}"" value=""{VALUE}"" onchange=""{EVENT}"" {ATTR}>{LABEL}";
                radio += @"       </label><BR>";

                // CSafeStr turns the stored object into a string. That string is used both for the
                // attribute and as the label fallback, and the attribute copy also goes through
                // ValEscapeHtml.
                string fvalue = SafeUtil.CSafeStr(fv.Value);
                radio = radio.Replace("{ID}", name + "_" + count.ToString());
                radio = radio.Replace("{NAME}", name);
                radio = radio.Replace("{VALUE}", SafeUtil.ValEscapeHtml(fvalue));
                radio = radio.Replace("{LABEL}", string.IsNullOrEmpty(fv.Prompt) ? fvalue : fv.Prompt);
                radio = radio.Replace("{EVENT}", "onChange('" + name + "');");

                string cAttr = string.Empty;
                // A (DISABLED) tag on a value disables only that entry; the other entries stay
                // selectable.
                if (fv.Tags.IsTagInString("(DISABLED)"))
                {
                    cAttr = "disabled";
                }
                radio = radio.Replace("{ATTR}", cAttr);

                sRadios += radio + Environment.NewLine;
                count++;
            }
            // The entries, separated by newlines, replace {RADIOS} as one block.
            HTML = HTML.Replace("{RADIOS}", sRadios);

            InjectHtmlImageAndTooltip(data, field, value, ref imgn, ref desc);

            return ReplaceEngine(HTML, name, uitp, datp, labl, desc, imgn, plhd, type, frmt, evnt, reqr, ivis, ireq);
        }

        /// <summary>
        /// Image checkboxes. Each value becomes a light button tile holding a checkbox and the
        /// value's image, with the prompt as the image title.
        /// </summary>
        public static string CreateHtmlCheckbox_WithImages(DataModel data, InputField field, bool visible, string value)
        {
            // names
            string name = field.VariabilizedName();
            string uitp = field.ControlType.ToString();
            string datp = field.DataType.ToString();
            string ivis = visible ? "true" : "false";
            string ireq = field.Required ? "true" : "false";
            string labl = string.IsNullOrEmpty(field.Label) ? field.Name : field.Label;
            string desc = field.Description;  // html code
            string imgn = "";                 // html code
            string type = "checkbox";
            string plhd = "";
            string frmt = "";
            string evnt = "";
            string reqr = "";

            string HTML = @"
                <div class=""container-fluid form-check form-switch form-field"" rd-field=""{NAME}"" rd-uitype=""{UITP}"" rd-datatype=""{DATP}"" rd-initvis=""{IVIS}"" rd-initreq=""{IREQ}"">{DESC}{IMGN}
				    <label class=""check-label field-label"">{LABL}</label><BR>
                    <div class=""btn-group btn-group-toggle"" data-toggle=""buttons"">
                        <ul class=""image-group"">
                            <div class=""{COLS}"">
                                {RADIOS}
                            </div>
                        </ul>
                    </div>
                    <div class=""invalid-feedback"">
                        {VALMSG}
                    </div>
			    </div>";

            InjectInvalidValue(ref HTML);
            // Image tiles get no column class unless a (COLS=n) tag sets one.
            UpdateCOLS(ref HTML, field.Options, "");

            var sRadios = "";
            var count = 1;
            foreach (FieldValue fv in field.Values)
            {
                string radio = @"<li class=""btn btn-light"" rd-value=""{VALUE}"">
                    <input type=""checkbox"" name=""{NAME}"" id=""{NAME}"" value=""{VALUE}"" onchange=""{EVENT}"" autocomplete=""off"" {ATTR}> 
                    <img src=""{SRC}"" alt="""" title=""{LABEL}"" class=""value-image"" {IMGATTR}>
                </li>";

                // {NAME} is replaced by the numbered name before ReplaceEngine runs, so both name
                // and id become e.g. Size_1 and each image checkbox is sent under its own name.
                // count is incremented per entry, so the suffixes run _1, _2 and so on.
                radio = radio.Replace("{NAME}", name + "_" + count.ToString());
                radio = radio.Replace("{VALUE}", SafeUtil.ValEscapeHtml(SafeUtil.CSafeStr(fv.Value)));
                radio = radio.Replace("{LABEL}", fv.Prompt);
                // GetImageSrc turns resource references into data URIs and leaves other image
                // strings unchanged; a value without an image gets src="".
                radio = radio.Replace("{SRC}", GetImageSrc(data, fv.Image));
                // The change handler uses the plain field name rather than the numbered one, so
                // every tile reports the same field.
                radio = radio.Replace("{EVENT}", "onChange('" + name + "');");

                string cAttr = string.Empty;
                string cIAtr = string.Empty;
                // Disabled entries also get their image drawn at half opacity, alongside the
                // disabled checkbox.
                if (fv.Tags.IsTagInString("(DISABLED)"))
                {
                    cAttr = "disabled";
                    cIAtr = "style=\"opacity: 0.5\"";
                }
                radio = radio.Replace("{ATTR}", cAttr);
                radio = radio.Replace("{IMGATTR}", cIAtr);

                sRadios += radio + Environment.NewLine;
                count++;
            }
            HTML = HTML.Replace("{RADIOS}", sRadios);

            InjectHtmlImageAndTooltip(data, field, value, ref imgn, ref desc);

            return ReplaceEngine(HTML, name, uitp, datp, labl, desc, imgn, plhd, type, frmt, evnt, reqr, ivis, ireq);
        }
        #endregion // Checkbox

        #region Radios

        /// <summary>
        /// Renders one radio button per value. They share the field name, so only one can be
        /// selected, and the grid is set by (COLS=n) with one column by default. Fields whose
        /// values have images use the tile variant.
        /// </summary>
        public static string CreateHtmlRadios(DataModel data, InputField field, bool visible, string value)
        {
            if (field.HasImages())
                return CreateHtmlRadios_WithImages(data, field, visible, value);

            // names
            string name = field.VariabilizedName();
            string uitp = field.ControlType.ToString();
            string datp = field.DataType.ToString();
            string ivis = visible ? "true" : "false";
            string ireq = field.Required ? "true" : "false";
            string labl = string.IsNullOrEmpty(field.Label) ? field.Name : field.Label;
            string desc = field.Description;  // html code
            string imgn = "";                 // html code
            string type = "radio";
            string plhd = "";
            string frmt = "";
            string evnt = "";
            string reqr = "";

            string HTML = @"
                <div class=""container-fluid form-check form-field"" rd-field=""{NAME}"" rd-uitype=""{UITP}"" rd-datatype=""{DATP}"" rd-initvis=""{IVIS}"" rd-initreq=""{IREQ}"">{DESC}{IMGN}
				    <label class=""row check-label field-label"">{LABL}</label>
                    <div class=""{COLS}"">
                        {RADIOS}
                        <div class=""invalid-feedback"">
                            {VALMSG}
                        </div>
                    </div>
			    </div>";

            InjectInvalidValue(ref HTML);
            UpdateCOLS(ref HTML, field.Options, "form-check-grid-1");

            var sRadios = "";
            var count = 1;
            foreach (FieldValue fv in field.Values)
            {
                string radio = "";
                radio += @"
                    <div class=""col-auto form-check-div""><label class=""form-check-label"">
                        <input type=""radio"" class=""form-check-input"" id=""{ID}"" name=""{NAME}"" value=""{VALUE}"" onchange=""{EVENT}"" {ATTR}>{LABEL}
                    </label></div>";

                radio = radio.Replace("{ID}", name + "_" + count.ToString());
                radio = radio.Replace("{NAME}", name);
                radio = radio.Replace("{VALUE}", SafeUtil.ValEscapeHtml(SafeUtil.CSafeStr(fv.Value)));
                // The label falls back to the value when the prompt is empty. This cast needs
                // Value to be a string or null.
                radio = radio.Replace("{LABEL}", string.IsNullOrEmpty(fv.Prompt) ? (string)fv.Value : fv.Prompt);
                radio = radio.Replace("{EVENT}", "onChange('" + name + "');");

                string cAttr = string.Empty;
                if (fv.Tags.IsTagInString("(DISABLED)"))
                {
                    cAttr = "disabled";
                }
                radio = radio.Replace("{ATTR}", cAttr);

                sRadios += radio + Environment.NewLine;
                count++;
            }
            HTML = HTML.Replace("{RADIOS}", sRadios);

            InjectHtmlImageAndTooltip(data, field, value, ref imgn, ref desc);

            return ReplaceEngine(HTML, name, uitp, datp, labl, desc, imgn, plhd, type, frmt, evnt, reqr, ivis, ireq);
        }

        /// <summary>
        /// Image radios. Each value becomes a tile with a radio button and its image, and per-value
        /// WIDTH, HEIGHT and STYLE tags size the image.
        /// </summary>
        public static string CreateHtmlRadios_WithImages(DataModel data, InputField field, bool visible, string value)
        {
            // names
            string name = field.VariabilizedName();
            string uitp = field.ControlType.ToString();
            string datp = field.DataType.ToString();
            string ivis = visible ? "true" : "false";
            string ireq = field.Required ? "true" : "false";
            string labl = string.IsNullOrEmpty(field.Label) ? field.Name : field.Label;
            string desc = field.Description;  // html code
            string imgn = "";                 // html code
            string type = "radio";
            string plhd = "";
            string frmt = "";
            string evnt = "";
            string reqr = "";

            string HTML = @"
                <div class=""container-fluid form-check form-field"" rd-field=""{NAME}"" rd-uitype=""{UITP}"" rd-datatype=""{DATP}"" rd-initvis=""{IVIS}"" rd-initreq=""{IREQ}"">{DESC}{IMGN}
				    <label class=""check-label field-label"">{LABL}</label><BR>
                    <div class=""btn-group btn-group-toggle"" data-toggle=""buttons"">
                        <ul class=""image-group"">
                            <div class=""{COLS}"">
                                {RADIOS}
                            </div>
                        </ul>
                    </div>
                    <div class=""invalid-feedback"">
                        {VALMSG}
                    </div>
			    </div>";

            InjectInvalidValue(ref HTML);
            UpdateCOLS(ref HTML, field.Options, "");

            var sRadios = "";
            var count = 1;
            foreach (FieldValue fv in field.Values)
            {
                string radio = @"<li class=""btn btn-light box-image"" rd-value=""{VALUE}"">
                    <input type=""radio"" name=""{NAME}"" id=""{ID}"" value=""{VALUE}"" onchange=""{EVENT}"" autocomplete=""off"" {ATTR}> 
                    <img src=""{SRC}"" alt="""" title=""{LABEL}"" class=""value-image"" {WIDTH}{IMGATTR}>
                </li>";

                // Here only the id is numbered and the name stays shared, so the tiles form one
                // radio group.
                radio = radio.Replace("{ID}", name + "_" + count.ToString());
                radio = radio.Replace("{NAME}", name);
                radio = radio.Replace("{VALUE}", SafeUtil.ValEscapeHtml(SafeUtil.CSafeStr(fv.Value)));
                radio = radio.Replace("{LABEL}", fv.Prompt);
                radio = radio.Replace("{SRC}", GetImageSrc(data, fv.Image));
                radio = radio.Replace("{EVENT}", "onChange('" + name + "');");

                // Style parts are collected in the order width, height, free style and joined with
                // ";". Each size first goes through AppendIfNumeric with "px". Example: a width of
                // 80px and a height of 40px produce style="width:80px;height:40px". With none of
                // these tags, {WIDTH} is removed.
                string sWidth = "";
                var styleValues = new List<string>();
                string width = "";
                if (fv.Tags.DecodeTagInString("(WIDTH=", ref width))
                {
                    width = SafeUtil.AppendIfNumeric(width, "px");
                    styleValues.Add("width:" + width);
                }
                string height = "";
                if (fv.Tags.DecodeTagInString("(HEIGHT=", ref height))
                {
                    height = SafeUtil.AppendIfNumeric(height, "px");
                    styleValues.Add("height:" + height);
                }

                string sStyle = "";
                if (fv.Tags.DecodeTagInString("(STYLE=", ref sStyle))
                {
                    // A STYLE tag that decodes to null adds an empty part to the list.
                    styleValues.Add(sStyle ?? "");
                }
                if (styleValues.Count > 0) {
                    sWidth = "style=\"" + string.Join(";", styleValues) + "\"";
                }
                radio = radio.Replace("{WIDTH}", sWidth);

                string cAttr = string.Empty;
                string cIAtr = string.Empty;
                if (fv.Tags.IsTagInString("(DISABLED)"))
                {
                    cAttr = "disabled";
                    cIAtr = "style=\"opacity: 0.5\"";
                }
                radio = radio.Replace("{ATTR}", cAttr);
                radio = radio.Replace("{IMGATTR}", cIAtr);

                sRadios += radio + Environment.NewLine;
                count++;
            }
            HTML = HTML.Replace("{RADIOS}", sRadios);

            InjectHtmlImageAndTooltip(data, field, value, ref imgn, ref desc);

            return ReplaceEngine(HTML, name, uitp, datp, labl, desc, imgn, plhd, type, frmt, evnt, reqr, ivis, ireq);
        }

        #endregion // Radios

        #region Dropdown

        /// <summary>
        /// Renders a select with one option per value. When the field is required, the attribute
        /// text is the lower-cased CommonStrings.Required. Value lists with images go to the image
        /// variant.
        /// </summary>
        public static string CreateHtmlDropdown(DataModel data, InputField field, bool visible, string value)
        {
            if (field.HasImages())
                return CreateHtmlDropdown_WithImages(data, field, visible, value);

            // names
            string name = field.VariabilizedName();
            string uitp = field.ControlType.ToString();
            string datp = field.DataType.ToString();
            string ivis = visible ? "true" : "false";
            string ireq = field.Required ? "true" : "false";
            string labl = string.IsNullOrEmpty(field.Label) ? field.Name : field.Label;
            string desc = field.Description;  // html code
            string imgn = "";                 // html code
            string type = "";
            string plhd = "";
            string frmt = "";
            string evnt = "onChange('" + name + "');";
            string reqr = field.Required ? CommonStrings.Required.ToLower() : "";

            string HTML = @"
                <div class=""form-group form-field"" rd-field=""{NAME}"" rd-uitype=""{UITP}"" rd-datatype=""{DATP}"" rd-initvis=""{IVIS}"" rd-initreq=""{IREQ}"">{DESC}{IMGN}
				    <label for=""{NAME}"" class=""field-label"">{LABL}</label>
				    <select class=""form-control"" id=""{NAME}"" name=""{NAME}"" onchange=""{EVNT}"" {REQR}>
					    {OPTIONS}                       
    				</select>
                    <div class=""invalid-feedback"">
                        {VALMSG}
                    </div>
	    		</div>";

            InjectInvalidValue(ref HTML);

            string opts = "";
            foreach (FieldValue fv in field.Values)
            {
                // The escaped value is used both as the option value and as the prompt fallback.
                string fvalue = SafeUtil.ValEscapeHtml(SafeUtil.CSafeStr(fv.Value));
                string LI = @"       <option value=""{VALUE}"" {ATTR}>{PROMPT}</option>";
                LI = LI.Replace("{VALUE}", fvalue);
                LI = LI.Replace("{PROMPT}", string.IsNullOrEmpty(fv.Prompt) ? fvalue : fv.Prompt);
                string cAttr = string.Empty;
                if (fv.Tags.IsTagInString("(DISABLED)"))
                {
                    cAttr = "disabled";
                }
                LI = LI.Replace("{ATTR}", cAttr);
                opts += LI + Environment.NewLine;
            }
            HTML = HTML.Replace("{OPTIONS}", opts);

            InjectHtmlImageAndTooltip(data, field, value, ref imgn, ref desc);

            return ReplaceEngine(HTML, name, uitp, datp, labl, desc, imgn, plhd, type, frmt, evnt, reqr, ivis, ireq);
        }

        /// <summary>
        /// Same select as the plain dropdown, but each option also carries data-imagesrc and
        /// data-description. rd-uitype is "dropdown-image" instead of the control type, which keeps
        /// the two kinds apart in the markup.
        /// </summary>
        public static string CreateHtmlDropdown_WithImages(DataModel data, InputField field, bool visible, string value)
        {
            // names
            string name = field.VariabilizedName();
            string uitp = "dropdown-image";
            string datp = field.DataType.ToString();
            string ivis = visible ? "true" : "false";
            string ireq = field.Required ? "true" : "false";
            string labl = string.IsNullOrEmpty(field.Label) ? field.Name : field.Label;
            string desc = field.Description;  // html code
            string imgn = "";                 // html code
            string type = "";
            string plhd = "";
            string frmt = "";
            string evnt = "onChange('" + name + "');";
            string reqr = field.Required ? CommonStrings.Required.ToLower() : "";

            string HTML = @"
                <div class=""form-group form-field"" rd-field=""{NAME}"" rd-uitype=""{UITP}"" rd-datatype=""{DATP}"" rd-initvis=""{IVIS}"" rd-initreq=""{IREQ}"">{DESC}{IMGN}
				    <label for=""{NAME}"" class=""field-label"">{LABL}</label>
				    <select class=""form-control"" id=""{NAME}"" name=""{NAME}"" onchange=""{EVNT}"" {REQR}>
					    {OPTIONS}                       
    				</select>
                    <div class=""invalid-feedback"">
                        {VALMSG}
                    </div>
	    		</div>";

            InjectInvalidValue(ref HTML);

            string opts = "";
            foreach (FieldValue fv in field.Values)
            {
                string fvalue = SafeUtil.ValEscapeHtml(SafeUtil.CSafeStr(fv.Value));
                // Tags that start with "(" are taken as option tags and give no description; any
                // other Tags text becomes the description. Example: Tags "Steel frame" gives
                // data-description="Steel frame", while "(DISABLED)" gives an empty description
                // and a disabled option.
                string ftip = fv.Tags.StartsWith("(") ? string.Empty : fv.Tags;
                string LI = @"       <option value=""{VALUE}"" data-imagesrc=""{SRC}"" data-description=""{TIPS}"" {ATTR}>{PROMPT}</option>";
                LI = LI.Replace("{VALUE}", fvalue);
                LI = LI.Replace("{PROMPT}", string.IsNullOrEmpty(fv.Prompt) ? fvalue : fv.Prompt);
                LI = LI.Replace("{SRC}", GetImageSrc(data, fv.Image));
                LI = LI.Replace("{TIPS}", ftip);

                string cAttr = string.Empty;
                if (fv.Tags.IsTagInString("(DISABLED)"))
                {
                    cAttr = "disabled";
                }
                LI = LI.Replace("{ATTR}", cAttr);
                opts += LI + Environment.NewLine;
            }
            HTML = HTML.Replace("{OPTIONS}", opts);

            InjectHtmlImageAndTooltip(data, field, value, ref imgn, ref desc);

            return ReplaceEngine(HTML, name, uitp, datp, labl, desc, imgn, plhd, type, frmt, evnt, reqr, ivis, ireq);
        }

        #endregion // Dropdown

        #region helper methods

        /// <summary>
        /// Minimal page that reports the player file path which could not be found; the path is
        /// inserted as given.
        /// </summary>
        public static string CreateMissingPlayerFileError(string playerFile)
        {
            string HTML = "<HTML><BODY>{0}</BODY></HTML>";
            string cContent = "Cannot find player html file:<br><br>" + playerFile;
            return string.Format(HTML, cContent);
        }

        /// <summary>
        /// Wraps one error message in a failed CompilerResult and renders it with the shared error
        /// layout.
        /// </summary>
        public static string CreateHtmlSimpleError(string source, string error, string caption)
        {
            CompilerResult err = CompilerResult.Fail(source, error, null);
            return CreateHtmlCompilerErrors(err, caption);
        }

        public static string CreateHtmlExceptionError(string source, Exception ex, string caption)
        {
            // Collects the messages of the exception and all its inner exceptions, then splits on
            // both CR and LF characters and drops empty entries, so each non-blank line becomes
            // its own error. Example: text Outer, a line break, then Inner gives the two entries
            // Outer and Inner.
            var errmsg = VBNetUtility.GetThisAndAllInnerExceptionMessages(ex, "").Split(Environment.NewLine.ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
            CompilerResult err = CompilerResult.Fail(source, errmsg, null);
            return CreateHtmlCompilerErrors(err, caption);
        }

        /// <summary>
        /// Renders the errors as list items. Items without a LinkID show either the source and
        /// message or just the message. Items with a LinkID get a clickable image that calls
        /// fire_event_link with that id. An empty caption returns only the &lt;ul&gt; list, with no
        /// page wrapper, script or line-break conversion.
        /// </summary>
        public static string CreateHtmlCompilerErrors(CompilerResult cErrors, string caption)
        {
            string HTML = @"
                <HTML>
                    <BODY>
                    <h4>{CAPTION}</h4>
                    <ul>
                    {ERRORS}
                    </ul>
                    {SCRIPT}
                    </BODY>
                </HTML>";

            #region Error list

            HTML = HTML.Replace("{CAPTION}", caption);
            
            string errors = "";
            foreach (ErrorItem item in cErrors.Errors)
            {
                if (string.IsNullOrEmpty(item.LinkID))
                {
                    // compile error has no specific link
                    if (string.IsNullOrEmpty(item.Source))
                    {
                        // Only an item with neither source nor message gets the fallback text, and
                        // this assignment writes back into the item itself.
                        if (string.IsNullOrEmpty(item.Message))
                            item.Message = "Unknown error.";
                        errors += string.Format("<li>{0}</li>", item.Message) + Environment.NewLine;
                    }
                    else
                    {
                        // With a source, the source and the message are split by a <BR> within one
                        // bullet.
                        errors += string.Format("<li>{0}<BR>{1}</li>", item.Source, item.Message) + Environment.NewLine;
                    }

                }
                else
                {
                    // create a html event link
                    string link = "javascript:fire_event_link('" + item.LinkID + "');";
                    // The inline styles drop the bullet and pull the link icon 2em into the left
                    // margin beside the text.
                    string sStyleLi = "list-style-type: none;";
                    string sStyleA  = "vertical-align: middle; margin: 0 0.5em 0 -2em;";
                    string sStyleSrc = "font-size:1.1em;";
                    string sStyleDet = "font-size:0.9em;";
                    errors += "<li style=\"" + sStyleLi + "\">" +
                        "<a href=\"" + link +
                            "\" style=\"float: left;\"><img style=\"" + sStyleA + "\" " +
                            "src=\"http://localhost/back.png\"/></a>";
                    // Linked items use msgsource and msgdetail divs instead of a <BR>, with the
                    // source drawn slightly larger than the detail.
                    if (string.IsNullOrEmpty(item.Source))
                        errors += "<div style=\"" + sStyleDet + "\" class=\"msgdetail\">" + item.Message + "</div></li>" + Environment.NewLine;
                    else
                        errors += "<div style=\"" + sStyleSrc + "\" class=\"msgsource\">" + item.Source + "</div><div style=\"" + sStyleDet + "\" class=\"msgdetail\">" + item.Message + "</div></li>" + Environment.NewLine;
                }
            }

            #endregion // Error list

            // An empty caption returns here, so the {ERRORS}, {SCRIPT} and line-break steps below
            // apply only to full pages.
            if (string.IsNullOrEmpty(caption))
                return "<ul>" + errors + "</ul>";

            // The C# literal "\\r\\n" is four characters, backslash r backslash n, so this turns
            // escaped newline text inside messages into <br>. Real line breaks are not changed.
            HTML = HTML.Replace("{ERRORS}", errors).Replace("\\r\\n", "<br>");

            #region Event javascript

            // fire_event_link passes the link id to the host. It uses the addin object under
            // chrome.webview host objects when window.chrome exists and falls back to
            // window.external. Any failure is only logged to the console.
            string evScript = @"
            <SCRIPT>
                function fire_event_link(link) {
	                console.log(""link event fired: "" + link);
	                try {
		                if (window.chrome)
			                window.chrome.webview.hostObjects.sync.addin.link(link);
		                else if (window.external)
			                window.external.link(link);
	                } catch (ex) { console.error(ex) }
                }
            </SCRIPT>";

            #endregion // Event javascript

            // The script is added only to full pages, after the list whose links call it.
            HTML = HTML.Replace("{SCRIPT}", evScript);
            return HTML;
        }
        
        /// <summary>
        /// Returns "" when there is no image. A reference starting with "{F:" is looked up among
        /// the model's resource files and becomes a data URI built from the file extension and the
        /// stored base64 content. When no resource matches, the reference string itself is
        /// returned, as is any other string, which is used as a direct link.
        /// </summary>
        public static string GetImageSrc(DataModel data, string ImageRef)
        {
            if (string.IsNullOrEmpty(ImageRef)) return "";

            string imgSrc = ImageRef;  // assume it's a direct link

            // Only the "{F:" prefix is checked; the whole string is passed to FindResourceFile.
            if (ImageRef.StartsWith("{F:"))
            {
                var resItem = data.FindResourceFile(ImageRef);
                if (resItem != null)
                {
                    var ext = resItem.FileExtension();
                    imgSrc = $"data:image/{ext};base64, {resItem.Content}";
                }
            }
            return imgSrc;
        }

        /// <summary>
        /// Fills imgn with the field's image block. When there is a description, it turns that text
        /// into the image's tooltip and clears desc. With no field image it returns at once,
        /// leaving imgn as the caller set it and desc untouched, so the description renders in
        /// {DESC} instead.
        /// </summary>
        public static void InjectHtmlImageAndTooltip(DataModel data, InputField field, string value, ref string imgn, ref string desc)
        {
            if (string.IsNullOrEmpty(field.Image))
                return;
            // Starts from the field image as a direct link, which is replaced only if a resource
            // lookup below succeeds.
            string imgsrc = field.Image;
            string imgalt = "";
            string imgatr = "";
            string imgstl = "";

            imgn = @"<div class=""field-image"" >
                        <img class=""center-fit"" src=""{SRC}"" {STL} {ALT}/>
                    </div>";

            // replace file refs with media file paths
            if (field.Image.StartsWith("{F:"))
            {
                var resItem = data.FindResourceFile(field.Image);
                if (resItem != null)
                {
                    var ext = resItem.FileExtension();
                    imgsrc = $"data:image/{ext};base64, {resItem.Content}";
                }
            }

            // dynamic images
            if (field.Values != null && field.HasOption(Const.Tag_Input_DYNIMAGE))
            {
                // find the image associated with the current value
                FieldValue fv = field.Values.FirstOrDefault(val => val.Value.ToString().IsSameString(value));
                // The first value whose text matches the current value, compared with
                // IsSameString, supplies the image. Example: field image panel.png, current value
                // B, and value B with image b.png give src b.png. A resource reference that
                // resolves to nothing keeps the earlier src, and no match at all keeps the field
                // image.
                if (fv != null)
                {
                    // A matching value without an image keeps the field image.
                    if (!string.IsNullOrEmpty(fv.Image) && fv.Image.StartsWith("{F:"))
                    {
                        var resItem = data.FindResourceFile(fv.Image);
                        if (resItem != null)
                        {
                            var ext = resItem.FileExtension();
                            imgsrc = $"data:image/{ext};base64, {resItem.Content}";
                        }
                    }
                    else if (!string.IsNullOrEmpty(fv.Image))
                    {
                        imgsrc = fv.Image;
                    }
                }
            }

            // tooltip: replace with title=""
            if (!string.IsNullOrEmpty(desc))
            {
                // The description becomes tooltip attributes on the image: data-toggle and
                // data-placement set up the tooltip, title holds the text, and data-html="true" is
                // added only when IsHtmlText reports markup. Clearing desc stops the same text
                // from also appearing in {DESC}.
                imgalt = "data-toggle=\"tooltip\" {HTM}data-placement=\"top\" title=\"{TIP}\" ";
                if (desc.IsHtmlText())
                    imgatr = "data-html=\"true\"";
                imgalt = imgalt.Replace("{TIP}", desc);
                imgalt = imgalt.Replace("{HTM}", imgatr);
                desc = "";
            }
            // Field options size the image the same way value tags do for image radios, but with
            // capitalised property names. Example: WIDTH giving 120px yields style="Width:120px".
            var styleValues = new List<string>();
            string width = string.Empty;
            if (field.Options.DecodeTagInString("(WIDTH=", ref width))
            {
                width = SafeUtil.AppendIfNumeric(width, "px");
                styleValues.Add("Width:" + width);
            }
            string height = string.Empty;
            if (field.Options.DecodeTagInString("(HEIGHT=", ref height))
            {
                height = SafeUtil.AppendIfNumeric(height, "px");
                styleValues.Add("Height:" + height);
            }
            var sStyle = "";
            if (field.Options.DecodeTagInString("(STYLE=", ref sStyle))
            {
                styleValues.Add(sStyle ?? "");
            }
            if (styleValues.Count > 0)
            {
                imgstl = "style=\"" + string.Join(";", styleValues) + "\"";
            }
            // {STL}, {SRC} and {ALT} are filled on the block itself; ReplaceEngine later places
            // imgn into {IMGN}.
            imgn = imgn.Replace("{STL}", imgstl);
            imgn = imgn.Replace("{SRC}", imgsrc);
            imgn = imgn.Replace("{ALT}", imgalt);
        }

        /// <summary>
        /// Every template contains {VALMSG}. This fills it with the localized invalid-value text,
        /// falling back to the English default given here.
        /// </summary>
        public static void InjectInvalidValue(ref string html)
        {
            html = html.Replace("{VALMSG}", LanguageManager.LNG("web_invalid_value", "Please select a valid value."));
        }

        /// <summary>
        /// Sets the column class for radio and checkbox groups from (COLS=n) tags, n from 0 to 4,
        /// where 0 gives a plain row. The checks run in ascending order and each match overwrites
        /// the last, so the highest listed wins: options with both (COLS=1) and (COLS=3) give
        /// form-check-grid-3. With no tag, the caller's default applies.
        /// </summary>
        private static void UpdateCOLS(ref string html, string options, string defColsClass)
        {
            // (COLS=0) / (COLS=1) / (COLS=2) / (COLS=3) / (COLS=4)
            var Colscss = defColsClass;

            if (options.IsTagInString("(COLS=0)"))
                Colscss = "row";
            if (options.IsTagInString("(COLS=1)"))
                Colscss = "form-check-grid-1";
            if (options.IsTagInString("(COLS=2)"))
                Colscss = "form-check-grid-2";
            if (options.IsTagInString("(COLS=3)"))
                Colscss = "form-check-grid-3";
            if (options.IsTagInString("(COLS=4)"))
                Colscss = "form-check-grid-4";
            html = html.Replace("{COLS}", Colscss);
        }

        /// <summary>
        /// Final pass that fills the placeholders shared by all templates. Each Replace works on
        /// the output of the previous one, so placeholder text inside an earlier value, such as a
        /// label containing {TYPE}, is filled by a later step, while text inserted later is not
        /// rescanned. Replacing a placeholder that a template lacks changes nothing.
        /// Builder-specific placeholders such as {VALUE}, {OPTIONS} or {COLS} must be filled before
        /// this runs.
        /// </summary>
        private static string ReplaceEngine(string html, string name, string uitp, string datp, string labl, string desc, string imgn, 
            string plhd, string type, string frmt, string evnt, string reqr, string ivis, string ireq)
        {
            // {NAME} is replaced across the whole string, so the {NAME} markers inside buttons and
            // image tiles that were already inserted are filled as well.
            html = html.Replace("{NAME}", name);
            html = html.Replace("{UITP}", uitp);
            html = html.Replace("{DATP}", datp);
            html = html.Replace("{IVIS}", ivis);
            html = html.Replace("{LABL}", labl);
            html = html.Replace("{DESC}", desc);
            html = html.Replace("{IMGN}", imgn);
            html = html.Replace("{PLHD}", plhd);
            html = html.Replace("{TYPE}", type);
            html = html.Replace("{FRMT}", frmt);
            html = html.Replace("{EVNT}", evnt);
            html = html.Replace("{REQR}", reqr);
            html = html.Replace("{IREQ}", ireq);
            return html;
        }

        #endregion // helper methods

    }
}
