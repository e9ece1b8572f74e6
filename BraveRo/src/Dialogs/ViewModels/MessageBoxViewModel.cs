/*
 * Backs a modal message box whose icon, title, text, button set and optional "remember" checkbox
 * are filled in by static helpers. Each helper builds a fresh view model, sets it up, blocks in
 * the window manager's ShowDialog, and then reads back Result, plus SaveResult where there is an
 * out flag. Every button is an ActionCommand guarded by its Is...Enabled flag, and running it
 * stores a MessageBoxResult and calls TryClose. Result starts as None, so a dialog closed without
 * a command returns None. Some buttons share results: Continue gives OK, ReadOnly and Reset give
 * Yes, and Switch gives No.
 */
using Caliburn.Micro;
using LogoFX.Infra;
using System.Collections.Generic;
using System.Drawing;

using System.Windows;
using System.Windows.Input;
using WmuxDALIntefaces;
using Icon = System.Drawing.Icon;
using System.Linq;

namespace BraveRo.Dialogs.ViewModels
{
    public class MessageBoxViewModel : Screen
    {
        private MessageBoxResult _result;
        private Icon _icon;

        private string _Message;
        private string _Title;

        private bool _IsOkEnabled;
        private bool _IsYesEnabled;
        private bool _IsNoEnabled;
        private bool _IsCancelEnabled;
        private bool _IsContinueEnabled;
        private bool _IsReadOnlyEnabled;
        private bool _IsSwitchEnabled;

        /// <summary>
        /// Backs the remember checkbox. The helpers with an out flag copy it out after the dialog
        /// closes, and it stays false unless the view sets it.
        /// </summary>
        private bool _saveResult;

        /// <summary>
        /// Plain message box: SetButtons decides which commands can run, and moreAlerts replaces
        /// MoreAlerts only when it is non-null, leaving the property null otherwise.
        /// </summary>
        public static MessageBoxResult Show(string message, string title = "MessageBox",
                                            MessageBoxButton buttons = MessageBoxButton.OK, MessageBoxImage image = MessageBoxImage.None,
                                            bool asMultiple = false, List<IAlert> moreAlerts = null)
        {
            var vm = new MessageBoxViewModel();
            vm.SetImage(image);
            vm.SetButtons(buttons);
            vm.Title = title;
            vm.Message = message;
            vm.IsMultilpe = asMultiple;
            if (moreAlerts != null)
            {
                vm.MoreAlerts = moreAlerts;
            }

            // ShowDialog blocks until a command calls TryClose or the window is closed, so Result
            // is final when it is read below.
            IoC.Get<IWindowManager>().ShowDialog(vm);

            return vm.Result;
        }

        /// <summary>
        /// Same as the first Show, plus a remember checkbox that is shown only when rememberText is
        /// non-empty; rememberValue is returned either way and is false if the view never set it.
        /// </summary>
        public static MessageBoxResult Show(string message, out bool rememberValue, string rememberText = "", string title = "MessageBox",
            MessageBoxButton buttons = MessageBoxButton.OK, MessageBoxImage image = MessageBoxImage.None, bool asMultiple = false, 
            List<IAlert> moreAlerts = null)
        {
            var vm = new MessageBoxViewModel();
            vm.SetImage(image);
            vm.SetButtons(buttons);
            vm.Title = title;
            vm.Message = message;
            vm.IsMultilpe = asMultiple;
            if (moreAlerts != null)
            {
                vm.MoreAlerts = moreAlerts;
            }

            if (string.IsNullOrEmpty(rememberText) == false)
            {
                vm.RememberText = rememberText;
                vm.IsRememberVisible = true;
            }

            IoC.Get<IWindowManager>().ShowDialog(vm);

            rememberValue = vm.SaveResult;

            return vm.Result;
        }

        /// <summary>
        /// Update prompt: Continue (OK) and ReadOnly (Yes) are always offered, while Switch (No)
        /// and Cancel appear only when their flags are true. IsMultilpe and MoreAlerts keep their
        /// defaults.
        /// </summary>
        public static MessageBoxResult ShowOtaMessage(string message, string title, MessageBoxImage image, string rememberText, bool canSwitch, bool canCancel, out bool saveResult)
        {
            var vm = new MessageBoxViewModel();

            vm.SetImage(image);

            if (string.IsNullOrEmpty(rememberText) == false)
            {
                vm.RememberText = rememberText;
                vm.IsRememberVisible = true;
            }

            vm.SetOtaButtons(canSwitch, canCancel);
      
            vm.Title = title;
            vm.Message = message;          

            IoC.Get<IWindowManager>().ShowDialog(vm);

            saveResult = vm.SaveResult;

            return vm.Result;
        }

        /// <summary>
        /// Like the remember variant of Show, but the tooltip is set and shown together with the
        /// remember text, and only when rememberText is non-empty, so a tooltip passed with empty
        /// text is ignored.
        /// </summary>
        public static MessageBoxResult ShowDeregisterMessage(string message, string title, MessageBoxButton buttons, MessageBoxImage image, string rememberText, 
            string rememberTooltip, out bool saveResult)
        {
            var vm = new MessageBoxViewModel();

            vm.SetImage(image);            

            if (string.IsNullOrEmpty(rememberText) == false)
            {
                vm.RememberText = rememberText;
                vm.RememberTooltip = rememberTooltip;
                vm.IsRememberVisible = true;
                vm.IsRememberTooltipVisible = true;
            }

            vm.SetButtons(buttons);

            vm.Title = title;
            vm.Message = message;

            IoC.Get<IWindowManager>().ShowDialog(vm);

            saveResult = vm.SaveResult;

            return vm.Result;
        }

        /// <summary>
        /// Uses the serial-checking subclass, so Yes returns only once the typed serial equals
        /// deviceSerial. Exclamation has the same enum value as Warning, so SetImage picks
        /// SystemIcons.Warning.
        /// </summary>
        public static MessageBoxResult ShowBroadcastWithSerialMessage(string message, string deviceSerial, string title)                                           
        {
            var vm = new MessageBoxBroadcastViewModel(deviceSerial);
            vm.SetImage(MessageBoxImage.Exclamation);
            vm.SetButtons(MessageBoxButton.YesNo);

            vm.Title = title;
            vm.Message = message;
            vm.IsMultilpe = false;

            IoC.Get<IWindowManager>().ShowDialog(vm);

            return vm.Result;
        }

        /// <summary>
        /// Offers Continue, Reset and Cancel, which return OK, Yes and Cancel respectively.
        /// </summary>
        public static MessageBoxResult ShowResetBeforeSwuMessage(string message, string title)
        {
            var vm = new MessageBoxViewModel();
            vm.SetImage(MessageBoxImage.Exclamation);
            vm.SetResetBeforeSwuButtons();

            vm.Title = title;
            vm.Message = message;

            IoC.Get<IWindowManager>().ShowDialog(vm);

            return vm.Result;
        }

        public MessageBoxViewModel()
        {
            Result = MessageBoxResult.None;
        }

        /// <summary>
        /// Rebuilt from ImageIcon on every read, giving a new BitmapImage each time; it is null
        /// when SetImage received None or a value it does not map.
        /// </summary>
        public System.Windows.Media.Imaging.BitmapImage ImageToDisplay
        {
            get
            {
                if (ImageIcon != null)
                {
                    return ConvertIconToBitmapImage(ImageIcon);
                }
                else
                {
                    return null;
                }
                
            }
        }

        public bool IsYesEnabled
        {
            get { return _IsYesEnabled; }
            // The internal setters leave only code in this assembly, such as the helpers and
            // SetButtons, able to change which buttons run.
            internal set
            {
                _IsYesEnabled = value;
                NotifyOfPropertyChange(() => IsYesEnabled);
            }
        }

        public bool IsNoEnabled
        {
            get { return _IsNoEnabled; }
            internal set
            {
                _IsNoEnabled = value;
                NotifyOfPropertyChange(() => IsNoEnabled);
            }
        }

        public bool IsCancelEnabled
        {
            get { return _IsCancelEnabled; }
            internal set
            {
                _IsCancelEnabled = value;
                NotifyOfPropertyChange(() => IsCancelEnabled);
            }
        }

        public bool IsOkEnabled
        {
            get { return _IsOkEnabled; }
            internal set
            {
                _IsOkEnabled = value;
                NotifyOfPropertyChange(() => IsOkEnabled);
            }
        }

        public bool IsContinueEnabled
        {
            get { return _IsContinueEnabled; }
            internal set
            {
                _IsContinueEnabled = value;
                NotifyOfPropertyChange(() => IsContinueEnabled);
            }
        }  

        /// <summary>
        /// Unlike the other flags this one raises no change notification, so it has to be set
        /// before the dialog is shown, as SetResetBeforeSwuButtons does ahead of ShowDialog.
        /// </summary>
        public bool IsResetEnabled
        { get; set; }

        public bool IsReadonlyEnabled
        {
            get { return _IsReadOnlyEnabled; }
            internal set
            {
                _IsReadOnlyEnabled = value;
                NotifyOfPropertyChange(() => IsReadonlyEnabled);
            }
        }

        public bool IsSwitchEnabled
        {
            get { return _IsSwitchEnabled; }
            internal set
            {
                _IsSwitchEnabled = value;
                NotifyOfPropertyChange(() => IsSwitchEnabled);
            }
        }      

        public string Title
        {
            get
            {
                return _Title;
            }
            internal set
            {
                _Title = value;
                NotifyOfPropertyChange(() => Title);
            }
        }

        public string Message
        {
            get
            {
                return _Message;
            }
            internal set
            {
                _Message = value;
                NotifyOfPropertyChange(() => Message);
            }
        }

        public MessageBoxResult Result
        {
            get
            {
                return _result;
            }
            internal set
            {
                _result = value;
                NotifyOfPropertyChange(() => Result);
            }
        }

        /// <summary>
        /// Setting this notifies only ImageIcon and not ImageToDisplay, so the helpers set the icon
        /// before ShowDialog.
        /// </summary>
        public Icon ImageIcon
        {
            get
            {
                return _icon;
            }
            set
            {
                _icon = value;
                NotifyOfPropertyChange(() => ImageIcon);
            }
        }

        public bool IsMultilpe { get; set; }
        public List<IAlert> MoreAlerts { get; set; }

        public string RememberText
        { get; private set; }

        public string RememberTooltip
        { get; private set; }

        public bool IsRememberVisible 
        { get; private set; }

        public bool IsRememberTooltipVisible
        { get; private set; }

        public bool SaveResult 
        { 
            get 
            {
                return _saveResult;
            }
            set 
            {
                _saveResult = value;
            }
        }


        #region Commands

        /// <summary>
        /// The getter creates a new command on each access, guarded by IsOkEnabled; running it
        /// records OK and closes the dialog.
        /// </summary>
        public ICommand OkCommand
        {
            get
            {
                return ActionCommand.When(() => IsOkEnabled).Do( () =>
                    {
                        Result = MessageBoxResult.OK;
                        TryClose();
                        
                    }
               );
            }
           
        }

        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand.When(() => IsCancelEnabled).Do(() =>
                    {
                        Result = MessageBoxResult.Cancel;
                        TryClose();
                        
                    }
               );
            }
           
        }

        public ICommand YesCommand
        {
            get
            {
                return ActionCommand.When(() => IsYesEnabled).Do(() =>
                {
                    Result = MessageBoxResult.Yes;
                    TryClose();
                    
                }
               );
            }
           
        }

        public ICommand NoCommand
        {
            get
            {
                return ActionCommand.When(() => IsNoEnabled).Do(() =>
                {
                    Result = MessageBoxResult.No;
                    TryClose();
                    
                }
               );
            }
           
        }

        /// <summary>
        /// Continue reports OK, so a caller cannot tell it apart from an OK button by Result alone.
        /// </summary>
        public ICommand ContinueCommand
        {
            get
            {
                return ActionCommand.When(() => IsContinueEnabled).Do(() =>
                {
                    Result = MessageBoxResult.OK;
                    TryClose();
                }
               );
            }
           
        }

        /// <summary>
        /// ReadOnly reports Yes, the same value that the Yes and Reset buttons produce.
        /// </summary>
        public ICommand ReadOnlyCommand
        {
            get
            {
                return ActionCommand.When(() => IsReadonlyEnabled).Do(() =>
                {
                    Result = MessageBoxResult.Yes;
                    TryClose();
                }
               );
            }
           
        }

        /// <summary>
        /// Switch reports No, the same value as the No button.
        /// </summary>
        public ICommand SwitchCommand
        {
            get
            {
                return ActionCommand.When(() => IsSwitchEnabled).Do(() =>
                {
                    Result = MessageBoxResult.No;
                    TryClose();                   ;
                }
               );
            }
           
        }

        public ICommand ResetCommand
        {
            get
            {
                return ActionCommand.When(() => IsResetEnabled).Do(() =>
                {
                    Result = MessageBoxResult.Yes;
                    TryClose();
                }
               );
            }

        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Maps the WPF image kind to a system icon. Exclamation, Hand/Stop and Asterisk share
        /// values with Warning, Error and Information and land on those cases, while None falls to
        /// default and clears the icon.
        /// </summary>
        private void SetImage(MessageBoxImage a_eImage)
        {
            switch (a_eImage)
            {
                case MessageBoxImage.Warning:
                    ImageIcon = SystemIcons.Warning;
                    break;
                case MessageBoxImage.Error:
                    ImageIcon = SystemIcons.Error;
                    break;
                case MessageBoxImage.Information:
                    ImageIcon = SystemIcons.Information;
                    break;
                case MessageBoxImage.Question:
                    ImageIcon = SystemIcons.Question;
                    break;
                default:
                    ImageIcon = null;
                    break;
            }
        }

        /// <summary>
        /// Only turns flags on, never off. A button value outside these four cases enables nothing,
        /// which leaves the dialog without a usable button.
        /// </summary>
        private void SetButtons(MessageBoxButton a_eButton)
        {
            switch (a_eButton)
            {
                case MessageBoxButton.OK:
                    IsOkEnabled = true;
                    break;
                case MessageBoxButton.OKCancel:
                    IsOkEnabled = true;
                    IsCancelEnabled = true;
                    break;
                case MessageBoxButton.YesNo:
                    IsYesEnabled = true;
                    IsNoEnabled = true;
                    break;
                case MessageBoxButton.YesNoCancel:
                    IsYesEnabled = true;
                    IsNoEnabled = true;
                    IsCancelEnabled = true;
                    break;
            }
        }

        //OTA buttons
        private void SetOtaButtons(bool canSwitch, bool canCancel )
        {
            IsContinueEnabled = true;
            IsReadonlyEnabled = true;
            // These two are assigned straight from the arguments, so false also clears them,
            // unlike SetButtons, which only ever sets true.
            IsSwitchEnabled = canSwitch;
            IsCancelEnabled = canCancel;
        }

        private void SetResetBeforeSwuButtons()
        {
            IsContinueEnabled = true;
            IsResetEnabled = true;
            IsCancelEnabled = true;
        }

        /// <summary>
        /// The icon is drawn to a Bitmap and saved as PNG into a memory stream, and those bytes are
        /// copied into a second stream that becomes StreamSource.
        /// </summary>
        public static System.Windows.Media.Imaging.BitmapImage ConvertIconToBitmapImage(System.Drawing.Icon icon)
        {
            Bitmap bitmap = icon.ToBitmap();
            System.IO.MemoryStream memoryStream = new System.IO.MemoryStream();
            bitmap.Save(memoryStream, System.Drawing.Imaging.ImageFormat.Png);
            System.Windows.Media.Imaging.BitmapImage bitmapImage = new System.Windows.Media.Imaging.BitmapImage();
            bitmapImage.BeginInit();
            bitmapImage.StreamSource = new System.IO.MemoryStream(memoryStream.ToArray());
            bitmapImage.CreateOptions = System.Windows.Media.Imaging.BitmapCreateOptions.None;
            // With the Default cache option the image may read its source after EndInit, so only
            // the first stream is closed and the copy stays open for the BitmapImage.
            bitmapImage.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.Default;
            bitmapImage.EndInit();

            memoryStream.Close();
            return bitmapImage;
        }

        #endregion
    }
}
