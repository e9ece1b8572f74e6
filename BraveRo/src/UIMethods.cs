using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Globalization;
using System.IO;
using WmuxBusinessLogic;
using System.Reflection;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;
using WmuxMVCInterfaces;

namespace BraveRo
{
    /// <summary>
    /// Contains methods commonly used in UI.
    /// </summary>
    public static class UIMethods
    {
        /// <summary>
        /// Keys combination which opens the debug dialog.
        /// </summary>
        private const string m_keysCombination = "RENRELOR";

        /// <summary>
        /// Currently pressed keys of the debug combination.
        /// </summary>
        private static string m_pressedKeys = "";

        /// <summary>
        /// Recursion depth of the debug list creation.
        /// </summary>
        private static int m_recursionDepth = 0;

        /// <summary>
        /// Gets all supported cultures by supported they main resource dlls.
        /// In case io error occurs, returns null value.
        /// </summary>
        /// <param name="p_types">CultureTypes</param>
        /// <returns>Cultures array</returns>
        public static CMyCulture[] getSupportedCultures(CultureTypes p_types)
        {
            try
            {
                // Each culture with a satellite folder next to the executable that holds the main
                // resource assembly counts as supported; the folder name must equal the culture
                // name exactly, for example "de-DE".
                string[] directories = Directory.GetDirectories(Application.StartupPath);

                List<CMyCulture> cultureDirs = new List<CMyCulture>();

                foreach (string dir in directories)
                {
                    string dirCulture = dir.Substring(dir.LastIndexOf(@"\") + 1);

                    foreach (CultureInfo culture in CultureInfo.GetCultures(p_types))
                    {
                        if (culture.Name.Equals(dirCulture) && File.Exists(dir + @"\" + "WmuxCommonCS.resources.dll"))
                        {
                            cultureDirs.Add(new CMyCulture(culture));
                        }
                    }
                }

                return cultureDirs.ToArray();
            }
            catch (Exception ex)
            {
                // Any I/O failure is logged and null returned instead of an empty array, so
                // callers have to check for null.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Gets all supported cultures as List of CultureInfo by supported they main resource dlls.
        /// In case io error occurs, returns null value.
        /// </summary>
        /// <param name="p_types">CultureTypes</param>
        /// <returns>List of CultureInfo</returns>
        public static List<CultureInfo> GetSupportedCulturesList(CultureTypes p_types)
        {
            try
            {
                string[] directories = Directory.GetDirectories(Application.StartupPath);

                List<CultureInfo> cultureDirs = new List<CultureInfo>();

                foreach (string dir in directories)
                {
                    string dirCulture = dir.Substring(dir.LastIndexOf(@"\") + 1);

                    foreach (CultureInfo culture in CultureInfo.GetCultures(p_types))
                    {
                        if (culture.Name.Equals(dirCulture) && File.Exists(dir + @"\" + "WmuxCommonCS.resources.dll"))
                        {
                            cultureDirs.Add(culture);
                        }
                    }
                }

                return cultureDirs;
            }
            catch (Exception ex)
            {
                // As in getSupportedCultures, failure gives null, not an empty list.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Gets all controls in control collection.
        /// </summary>
        /// <param name="ctrls">Collection</param>
        /// <returns>Collection of controls</returns>
        public static List<Control> GetAllControls(System.Collections.IList ctrls)
        {
            List<Control> controls = new List<Control>();

            // Iterate in the Controls collection and run the method for each control.
            // Add currnet control to list and its children recursively.
            foreach (Control ctrl in ctrls)
            {
                controls.Add(ctrl);

                // Children are added right after their parent, so the result lists each parent
                // before its descendants.
                List<Control> childControls = GetAllControls(ctrl.Controls);
                controls.AddRange(childControls);
            }

            return controls;
        }

        /// <summary>
        /// Gets all menu items in menu item collection.
        /// </summary>
        /// <param name="items">Collection of menu items</param>
        /// <returns>Collection of menu items</returns>
        public static List<MenuItem> GetAllMenuItems(Menu.MenuItemCollection items)
        {
            List<MenuItem> allItems = new List<MenuItem>();

            foreach (MenuItem item in items)
            {
                allItems.Add(item);
                List<MenuItem> childItems = GetAllMenuItems(item.MenuItems);
                allItems.AddRange(childItems);
            }

            return allItems;
        }

        /// <summary>
        /// Gets all tool strip items in tool strip item collection.
        /// </summary>
        /// <param name="items">Collection</param>
        /// <returns>Collection of tool strip items</returns>
        public static List<ToolStripItem> GetAllToolStripItems(ToolStripItemCollection items)
        {
            List<ToolStripItem> colToolStripItems = new List<ToolStripItem>();

            foreach (ToolStripItem item in items)
            {
                colToolStripItems.Add(item);
                // Only drop-down items carry child items, so the recursion descends only into
                // those.
                if (item.GetType().IsSubclassOf(typeof(ToolStripDropDownItem)))
                {
                    List<ToolStripItem> childToolStripItems = GetAllToolStripItems(((ToolStripDropDownItem)item).DropDownItems);
                    colToolStripItems.AddRange(childToolStripItems);
                }
            }

            return colToolStripItems;
        }

        /// <summary>
        /// Applies the culture on controls of form.
        /// </summary>
        /// <param name="p_container">Container control</param>
        public static void ApplyCultureToForm(ContainerControl p_container)
        {
            try
            {
                //Get control collection
                List<Control> ctrls = GetAllControls(p_container.Controls);

                // List for all changes in UI
                List<ChangeInfo> changes = new List<ChangeInfo>();

                // For the form - [text resource name] in tag property
                if (p_container.GetType() == typeof(Form) || p_container.GetType().IsSubclassOf(typeof(Form)))
                {
                    if (p_container.Tag != null)
                    {
                        changes.Add(new ChangeInfo(p_container.Tag.ToString(), p_container, p_container.GetType()));
                    }

                    // MainMenu
                    if (((Form)p_container).Menu != null)
                    {
                        // for the each item in main menu [text resource name] in Tag
                        changes.Add(new ChangeInfo("", ((Form)p_container).Menu, ((Form)p_container).Menu.GetType()));
                        List<MenuItem> menuItems = GetAllMenuItems(((Form)p_container).Menu.MenuItems);
                        if (menuItems != null)
                        {
                            foreach (MenuItem item in menuItems)
                            {
                                if (item.Tag != null)
                                {
                                    changes.Add(new ChangeInfo(item.Tag.ToString(), item, item.GetType()));
                                }
                            }
                        }
                    }
                }

                // ContextMenu - for all items in context menu [text resource name] in Tag
                if (p_container.ContextMenu != null)
                {
                    changes.Add(new ChangeInfo("", p_container.ContextMenu, p_container.ContextMenu.GetType()));
                    List<MenuItem> menuItems = GetAllMenuItems(p_container.ContextMenu.MenuItems);
                    if (menuItems != null)
                    {
                        foreach (MenuItem item in menuItems)
                        {
                            if (item.Tag != null)
                            {
                                changes.Add(new ChangeInfo(item.Tag.ToString(), item, item.GetType()));
                            }
                        }
                    }
                }

                // ContextMenuStrip - for all items in context menu [text resource name] in Tag
                if (p_container.ContextMenuStrip != null)
                {
                    changes.Add(new ChangeInfo("", p_container.ContextMenuStrip, p_container.ContextMenuStrip.GetType()));
                    List<ToolStripItem> toolStripItems = GetAllToolStripItems(p_container.ContextMenuStrip.Items);
                    if (toolStripItems != null)
                    {
                        foreach (ToolStripItem item in toolStripItems)
                        {
                            if (item.Tag != null)
                            {
                                changes.Add(new ChangeInfo(item.Tag.ToString(), item, item.GetType()));
                            }
                        }
                    }
                }



                // For each control [text resource name] in Tag
                foreach (Control ctrl in ctrls)
                {
                    // Grids keep their texts; their child controls are still in the list and are
                    // handled on their own.
                    if (ctrl.GetType() == typeof(DataGridView) || ctrl.GetType().IsSubclassOf(typeof(DataGridView)))
                    {
                        // for the DataGridView don't change culture!
                        continue;
                    }
                    else if (ctrl.GetType() == typeof(ListView) || ctrl.GetType().IsSubclassOf(typeof(ListView)))
                    {
                        //  [Control.Name]  for the control
                        changes.Add(new ChangeInfo("", ctrl, ctrl.GetType()));
                        // [text resource name] in Tag for column headers
                        foreach (ColumnHeader header in ((ListView)ctrl).Columns)
                        {
                            if (header.Tag != null)
                            {
                                changes.Add(new ChangeInfo(header.Tag.ToString(), header, header.GetType()));
                            }
                        }
                    }
                    else if (ctrl.GetType() == typeof(ToolBar) || ctrl.GetType().IsSubclassOf(typeof(ToolBar)))
                    {
                        // [text resource name] in Tag for ToolBarButtons
                        changes.Add(new ChangeInfo("", ctrl, ctrl.GetType()));
                        foreach (ToolBarButton tbButton in ((ToolBar)ctrl).Buttons)
                        {
                            if (tbButton.Tag != null)
                            {
                                changes.Add(new ChangeInfo(tbButton.Tag.ToString(), tbButton, tbButton.GetType()));
                                if (tbButton.DropDownMenu != null)
                                {
                                    List<MenuItem> menuItems = GetAllMenuItems(tbButton.DropDownMenu.MenuItems);
                                    if (menuItems != null)
                                    {
                                        foreach (MenuItem item in menuItems)
                                        {
                                            if (item.Tag != null)
                                            {
                                                changes.Add(new ChangeInfo(item.Tag.ToString(), item, item.GetType()));
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                    else if (ctrl.GetType() == typeof(ToolStrip) || ctrl.GetType().IsSubclassOf(typeof(ToolStrip)))
                    {
                        // [Control.Name] for the ToolStrip control
                        changes.Add(new ChangeInfo("", ctrl, ctrl.GetType()));
                        List<ToolStripItem> toolStripItems = GetAllToolStripItems(((ToolStrip)ctrl).Items);
                        if (toolStripItems != null)
                        {
                            foreach (ToolStripItem item in toolStripItems)
                            {
                                if (item.Tag != null)
                                {
                                    changes.Add(new ChangeInfo(item.Tag.ToString(), item, item.GetType()));
                                }
                            }
                        }
                    }
                    else
                        if (ctrl.Tag != null)
                        {
                            changes.Add(new ChangeInfo(ctrl.Tag.ToString(), ctrl, ctrl.GetType()));
                        }
                        else
                        {
                            changes.Add(new ChangeInfo("", ctrl, ctrl.GetType()));
                        }
                }

                changes.TrimExcess();

                //Suspend layout: all controls
                for (int ci = 0; ci < changes.Count; ci++)
                {
                    if (changes[ci].Type.IsSubclassOf(typeof(Control)))
                    {
                        changes[ci].Type.InvokeMember("SuspendLayout", BindingFlags.InvokeMethod, null, changes[ci].Value, null);
                    }
                }

                //Change culture
                foreach (ChangeInfo changeInfo in changes)
                {
                    // Only entries with a resource name and a writable string Text property are
                    // changed; entries added with an empty name are kept only so their layout is
                    // suspended and resumed.
                    if (!string.IsNullOrEmpty(changeInfo.Name) && changeInfo.Type.GetProperty("Text", typeof(string)) != null && changeInfo.Type.GetProperty("Text", typeof(string)).CanWrite)
                    {
                        //Get the localized text for the control
                        string textValue = GlobalResource.ResourceManager.GetString(changeInfo.Name);

                        //if succeed, update the controls text
                        if (!string.IsNullOrEmpty(textValue))
                        {
                            changeInfo.Type.InvokeMember("Text",
                                                        BindingFlags.SetProperty, null,
                                                        changeInfo.Value,
                                                        new object[] { textValue });
                        }
                    }
                }

                //Resume layout: all controls
                for (int ci = changes.Count - 1; ci >= 0; ci--)
                {
                    if (changes[ci].Type.IsSubclassOf(typeof(Control)))
                    {
                        changes[ci].Type.InvokeMember("ResumeLayout", BindingFlags.InvokeMethod, null, changes[ci].Value, new object[] { true });
                    }
                }
            }
            catch (Exception x)
            {
                ErrorLogger.addToLog(x.StackTrace, x.Message);
            }
        }

        /// <summary>
        /// A class for holding the name,value and type of changes on the UI
        /// </summary>
        private class ChangeInfo
        {
            /// <summary>
            /// Resource object name
            /// </summary>
            string name;
            /// <summary>
            /// Resource value
            /// </summary>
            object value;
            /// <summary>
            /// Resource type
            /// </summary>
            Type type;

            /// <summary>
            /// Construct a ChangeInfo object
            /// </summary>
            /// <param name="name">Name of resource object</param>
            /// <param name="value">Object resource value</param>
            /// <param name="type">Object type</param>
            public ChangeInfo(string name, object value, Type type)
            {
                this.name = name;
                this.value = value;
                this.type = type;
            }

            /// <summary>
            /// Name of resource object getter
            /// </summary>
            public string Name
            {
                get
                {
                    return name;
                }
            }

            /// <summary>
            /// Resource value getter
            /// </summary>
            public object Value
            {
                get
                {
                    return value;
                }
            }

            /// <summary>
            /// Resource type getter
            /// </summary>
            public Type Type
            {
                get
                {
                    return type;
                }
            }
        }

        /// <summary>
        /// Validate MAC address.
        /// Assert valid MAC address if it's not 'Unknown' or '000000000000'.
        /// </summary>
        /// <param name="p_MACAddress">MAC address</param>
        /// <returns>True if MAC address is valid, False otherwise</returns>
        public static bool IsMACAddressValid(string p_MACAddress)
        {
            try
            {
                bool isValid = false;

                // Only the length is checked, exactly 12 characters, and the two sentinel values
                // are refused; the characters themselves are not checked to be hexadecimal.
                if (string.IsNullOrEmpty(p_MACAddress) || p_MACAddress.Length < 12 || p_MACAddress.Length > 12 || p_MACAddress.Equals(GlobalConsts.WmuxUnknown) || p_MACAddress.Equals("000000000000"))
                {
                    isValid = false;
                }
                else
                {
                    isValid = true;
                }

                return isValid;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return false;
            }
        }

        /// <summary>
        /// Disable all secific control.
        /// </summary>
        /// <param name="ctrl">Control</param>
        /// <param name="controlType">Type of the control</param>
        public static void DisableControls(Control ctrl, Type controlType)
        {
            try
            {
                // Null or childless controls end the recursion.
                if (ctrl == null || ctrl.Controls.Count == 0)
                {
                    return;
                }

                for (int i = 0; i < ctrl.Controls.Count; ++i)
                {
                    // Only an exact type match is disabled, not subclasses; a matching control's
                    // own children are not visited, since disabling it already affects them in
                    // Windows Forms.
                    if (ctrl.Controls[i].GetType() == controlType)
                    {
                        ctrl.Controls[i].Enabled = false;
                    }
                    else
                    {
                        DisableControls(ctrl.Controls[i], controlType);
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Check validation of unicode characters.
        /// </summary>
        /// <param name="unicodeString">Unicode string</param>
        /// <param name="errMessage">Error message</param>
        /// <returns>True, if there are no unicode, False otherwise</returns>
        public static bool UnicodeCharsValidation(string unicodeString, out string errMessage)
        {
            errMessage = string.Empty;

            // Validation fails when the helper reports Unicode content, with the resource message
            // as the error text.
            if (GlobalMethods.IsThisUnicode(unicodeString))
            {
                errMessage = GlobalResource.unicodeMsgTitle;
                return false;
            }

            return true;
        }

        /// <summary>
        /// Check validation of textbox value.
        /// </summary>
        /// <param name="txtBoxValue">Textbox value</param>
        /// <param name="errMessage">Error message</param>
        /// <returns>True, if the message is not empty, False otherwise</returns>
        public static bool TxtBoxValidation(string txtBoxValue, out string errMessage)
        {
            errMessage = string.Empty;

            if (String.IsNullOrEmpty(txtBoxValue))
            {
                errMessage = "This field cannot be empty";
                return false;
            }

            return true;
        }

        /// <summary>
        /// Check validation of 'SectorId' field.
        /// </summary>
        /// <param name="txtBoxValue">Textbox value</param>
        /// <param name="minLength">Minimum length value</param>
        /// <param name="unicodeValidationRequired">indicate need of unicode validation</param>
        /// <param name="errMessage">Error message</param>
        /// <returns>True, if field is valid, False otherwise</returns>
        public static bool InputSectorIdValidation(string txtBoxValue, int minLength, bool unicodeValidationRequired, out string errMessage)
        {
            // Regular sring validation check
            if (!TxtBoxValidation(txtBoxValue, out errMessage))
            {
                return false;
            }

            // Unicode validation check
            if (unicodeValidationRequired && !UnicodeCharsValidation(txtBoxValue, out errMessage))
            {
                return false;
            }

            // Special validation check
            if (txtBoxValue.Length < minLength)
            {
                errMessage = "Sector ID should be more than " + minLength + " characters.";
                return false;
            }

            return true;
        }

        /// <summary>
        /// Check validation of 'NetworkId' field.
        /// </summary>
        /// <param name="txtBoxValue">Textbox value</param>
        /// <param name="minLength">Minimum length value</param>
        /// <param name="unicodeValidationRequired">indicate need of unicode validation</param>
        /// <param name="errMessage">Error message</param>
        /// <returns>True, if field is valid, False otherwise</returns>
        public static bool InputNetworkIdValidation(string txtBoxValue, int minLength, bool unicodeValidationRequired, out string errMessage)
        {
            // Regular sring validation check
            if (!TxtBoxValidation(txtBoxValue, out errMessage))
            {
                return false;
            }

            // Unicode validation check
            if (unicodeValidationRequired && !UnicodeCharsValidation(txtBoxValue, out errMessage))
            {
                return false;
            }

            // Special validation check
            if (txtBoxValue.Length < minLength)
            {
                errMessage = "Network ID should be " + minLength + " characters.";
                return false;
            }

            return true;
        }

        /// <summary>
        /// Check validation of 'SiteName' field.
        /// </summary>
        /// <param name="siteName">Input site name</param>
        /// <param name="cpeNamesList">Current cpe site names list</param>
        /// <param name="errMessage">Error message</param>
        /// <returns>True, if field is valid, False otherwise</returns>
        public static bool SiteNameValidation(string siteName, List<string> cpeNamesList, out string errMessage)
        {
            // Regular sring validation check
            if (!TxtBoxValidation(siteName, out errMessage))
            {
                return false;
            }

            // The literal "Name" is refused as the unchanged default site name.
            if (siteName.Equals("Name"))
            {
                errMessage = "HSU Name should be different from default.";
                return false;
            }

            if (cpeNamesList == null || cpeNamesList.Count == 0)
            {
                return true;
            }

            // Comparison is case-sensitive and ordinal, so names differing only in case count as
            // unique.
            for (int i = 0; i < cpeNamesList.Count; i++)
            {
                if (siteName.Equals(cpeNamesList[i]))
                {
                    errMessage = "HSU Name should be unique.";
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Check default name text (should be changed).
        /// </summary>
        /// <param name="tetxtValue">Text from the text box</param>
        /// <param name="defaultVal">Default value</param>
        /// <param name="errMessage">Error message</param>
        /// <returns>True if text is valid, False otherwise</returns>
        public static bool DefaultNameAvoidValidation(string tetxtValue, string defaultVal, out string errMessage)
        {
            // Regular sring validation check
            if (!TxtBoxValidation(tetxtValue, out errMessage))
            {
                // The error text is set again here even though the empty check already produced
                // the same text.
                errMessage = "This field cannot be empty";
                return false;
            }

            // Special validation check
            if (tetxtValue.Equals(defaultVal))
            {
                errMessage = "Default value should be changed.";
                return false;
            }

            errMessage = string.Empty;
            return true;
        }

        /// <summary>
        /// Validate a user name for invalid characters, length and unicode characters.
        /// </summary>
        /// <param name="userName">The value to validate</param>
        /// <param name="errorMsg">An error message if the value won't pass the validation</param>
        /// <returns>True if the value passes, else False</returns>
        public static bool UserNameValidation(string userName, out string errorMsg)
        {
            //Validate empty 
            if (String.IsNullOrEmpty(userName))
            {
                errorMsg = "This field cannot be empty";
                return false;
            }

            // These separator characters are refused before the Unicode check, so a name failing
            // both reports the separator error.
            if (userName.IndexOf(";") != -1 || userName.IndexOf(",") != -1 || userName.IndexOf("|") != -1 || userName.IndexOf("%") != -1)
            {
                errorMsg = GlobalResource.snmpUserName_InvalidChars;
                return false;
            }

            return UnicodeCharsValidation(userName, out errorMsg);
        }

        /// <summary>
        /// Validate a password for invalid characters, length and unicode characters.
        /// </summary>
        /// <param name="password">The value to validate</param>
        /// <param name="errorMsg">An error message if the value won't pass the validation</param>
        /// <param name="minPassLenth">An optional value to represent the minimum character requirement for the password field</param>
        /// <returns>True if the value passes, else False</returns>
        public static bool PasswordValidation(string password, out string errorMsg, int minPassLenth = 8)
        {
            //Validate empty 
            if (String.IsNullOrEmpty(password))
            {
                errorMsg = GlobalResource.frmLoginMsg_EnterPassword;
                return false;
            }

            // Length is checked before the character set, so a short password with invalid
            // characters reports the length error; the minimum defaults to 8.
            if (password.Length < minPassLenth)
            {
                // The minimum length is passed as a format argument, so the resource text must
                // contain a {0} placeholder.
                errorMsg = String.Format(GlobalResource.EightCharPasswordMinSize, minPassLenth);
                return false;
            }

            if (password.IndexOf(";") != -1 ||
                password.IndexOf(" ") != -1 ||
                password.IndexOf(" ") != -1 ||
                password.IndexOf("*") != -1 ||
                password.IndexOf("@") != -1 ||
                password.IndexOf("?") != -1 ||
                password.IndexOf("|") != -1 ||
                password.IndexOf("#") != -1 ||
                password.IndexOf("|") != -1)
            {
                errorMsg = GlobalResource.frmLoginMsg_InvalidChars;
                return false;
            }

            return UnicodeCharsValidation(password, out errorMsg);
        }

        /// <summary>
        /// Creates the debug list.
        /// </summary>
        /// <param name="l_list">The list for debug info.</param>
        /// <param name="p_objectToReflect">The object to reflect.</param>
        static void CreateDebugList(List<KeyValuePair<string, string>> l_list, Object p_objectToReflect)
        {
            if (null == p_objectToReflect)
            {
                return;
            }
            MemberInfo[] MyMemberInfo = null;
            FieldInfo fieldInfo;
            KeyValuePair<string, string> keyValuePair = new KeyValuePair<string, string>();
            Type objectType = p_objectToReflect.GetType();
            // The filter accepts every member, so this returns all public and non-public, instance
            // and static fields of the runtime type.
            MyMemberInfo = objectType.FindMembers(
                    MemberTypes.Field,
                    BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static,
                    new MemberFilter(DelegateToSearchCriteria),
                    "");
            keyValuePair = new KeyValuePair<string, string>("Type for debug >>>>>>>>>> " + objectType.ToString(), p_objectToReflect.ToString());
            l_list.Add(keyValuePair);
            foreach (var member in MyMemberInfo)
            {
                fieldInfo = member as FieldInfo;
                // A failure on one field is logged and the loop moves on, so one throwing ToString
                // or getter does not end the whole dump.
                try
                {
                    if (fieldInfo != null && fieldInfo.GetValue(p_objectToReflect) != null)
                    {
                        keyValuePair = new KeyValuePair<string, string>(member.Name, fieldInfo.GetValue(p_objectToReflect).ToString());
                        l_list.Add(keyValuePair);
                        // Collections are listed element by element and not reflected into
                        // further; the continue skips the recursive dump for them.
                        if (null != fieldInfo.FieldType.GetInterface("ICollection"))
                        {
                            int i = 0;
                            foreach (object o in (ICollection)fieldInfo.GetValue(p_objectToReflect))
                            {
                                // Hashtable-style entries are listed under their own key; other
                                // elements are keyed by field name and position, for example
                                // "m_items_0", "m_items_1".
                                if (o is DictionaryEntry)
                                {
                                    keyValuePair = new KeyValuePair<string, string>(((DictionaryEntry)o).Key.ToString(), ((DictionaryEntry)o).Value.ToString());
                                    l_list.Add(keyValuePair);
                                }
                                else
                                {
                                    keyValuePair = new KeyValuePair<string, string>(member.Name + "_" + i, o.ToString());
                                    l_list.Add(keyValuePair);
                                }
                                i++;
                            }
                            continue;
                        }
                        else
                        {
                            // Fields of these primitive types are listed by their ToString value
                            // only; every other field type, including enums and other structs, is
                            // reflected into recursively while the depth budget lasts.
                            if (fieldInfo.FieldType != typeof(int) && fieldInfo.FieldType != typeof(double) & fieldInfo.FieldType != typeof(string) && fieldInfo.FieldType != typeof(bool))
                            {
                                // to avoid infinity loop passing through object's references
                                if (m_recursionDepth++ < 1000)
                                {
                                    CreateDebugList(l_list, fieldInfo.GetValue(p_objectToReflect));
                                }
                            }
                        }
                    }
                }
                catch (Exception e)
                {
                    ErrorLogger.addToLog(e.Message, e.StackTrace);
                }
            }
        }

        /// <summary>
        /// Delegates to search criteria.
        /// </summary>
        /// <param name="objMemberInfo">The object member info.</param>
        /// <param name="objSearch">The object search.</param>
        /// <returns></returns>
        static bool DelegateToSearchCriteria(MemberInfo objMemberInfo, Object objSearch)
        {
            return true;
        }

        #region Debug methods
        /// <summary>
        /// Debugs the key down handler.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.KeyEventArgs"/> instance containing the event data.</param>
        /// <param name="p_additionalObjectForDebug">The p_additional object for debug.</param>
        public static void Debug_KeyDownHandler(object sender, KeyEventArgs e, object p_additionalObjectForDebug)
        {
            try
            {
                // Holding Control or Alt also clears the progress, so shortcut keystrokes never
                // count toward the combination.
                if (!e.Control && !e.Alt)
                {
                    // Add keys to list
                    if (m_keysCombination.IndexOf(Convert.ToChar(e.KeyValue)) == -1)
                    {
                        m_pressedKeys = string.Empty;
                        return;
                    }
                    // A key is appended only once even if auto-repeat sends it again, so the
                    // pressed set stays a set of distinct characters; key-up removes it again, so
                    // the combination only matches while all its keys are held down together.
                    if (m_pressedKeys.IndexOf(Convert.ToChar(e.KeyValue)) == -1)
                    {
                        m_pressedKeys += (Convert.ToChar(e.KeyValue));
                    }
                    // Check if debug keys combination was pressed
                    if (DebugKeysWasPressed(m_pressedKeys))
                    {
                        // Progress is cleared before the dialog opens, so closing the modal dialog
                        // does not leave a full set that would reopen it on the next key.
                        m_pressedKeys = string.Empty;
                        List<KeyValuePair<string, string>> debugLst = new List<KeyValuePair<string, string>>();
                        // Create current debug info object
                        CreateDebugList(debugLst, sender);
                        CreateDebugList(debugLst, p_additionalObjectForDebug);
                        // Show debug dialog
                        frmDebug frm = new frmDebug(debugLst);
                        frm.ShowDialog();
                    }
                }
                else
                {
                    m_pressedKeys = string.Empty;
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Debugs the keys were pressed.
        /// </summary>
        /// <param name="p_pressedKeys">The pressed keys.</param>
        /// <returns></returns>
        private static bool DebugKeysWasPressed(string p_pressedKeys)
        {
            char[] charSet = m_keysCombination.ToCharArray();
            // Only the length and membership are compared, so key order does not matter; every key
            // is kept once (see the key-down handler), so all distinct keys of the combination
            // held down together in any order match it.
            if (m_keysCombination.Distinct().Count() != m_pressedKeys.Length)
            {
                return false;
            }
            foreach (var charTT in charSet)
            {
                if (!m_pressedKeys.Contains(charTT.ToString()))
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Debugs the key down handler.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.KeyEventArgs"/> instance containing the event data.</param>
        public static void Debug_KeyDownHandler(object sender, KeyEventArgs e)
        {
            Debug_KeyDownHandler(sender, e, null);
        }

        /// <summary>
        /// Debugs the key up handler.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.KeyEventArgs"/> instance containing the event data.</param>
        public static void Debug_KeyUpHandler(object sender, KeyEventArgs e)
        {
            try
            {
                // Remove key from list
                int indexInPressed = m_pressedKeys.IndexOf(Convert.ToChar(e.KeyValue));
                if (indexInPressed > -1)
                {
                    m_pressedKeys = m_pressedKeys.Remove(indexInPressed, 1);
                }
            }
            catch (Exception)
            {
            }
        }

        #endregion
    }
}
