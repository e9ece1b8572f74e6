/*
 * Shows a dialog that collects a text input file and an output folder and passes both to the
 * IKmzFileCreator service. The string that service returns is shown in a message box titled
 * FEATURE_NAME, and the dialog then closes. BrowseFileCommand fills both paths at once, using the
 * chosen file's folder as the default output. OkCommand is enabled only while both paths are
 * non-empty and the input file exists.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Client.Mvvm.ViewModel;
using LogoFX.Infra;
using Microsoft.Win32;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
    public class GenerateKmzFileDialogViewModel : Screen
    {
        private const string FEATURE_NAME = "Generate KMZ";

        private string _inputFilePath;
        public string InputFilePath
        {
            get { return _inputFilePath; }
            set
            {
                _inputFilePath = value;
                NotifyOfPropertyChange(() => InputFilePath);
            }
        }

        private string _outputFolderPath;
        public string OutputFolderPath
        {
            get { return _outputFolderPath; }
            set
            {
                _outputFolderPath = value;
                NotifyOfPropertyChange(() => OutputFolderPath);
            }
        }

        public ICommand CancelCommand
        {
            // Closes the screen without generating anything.
            get { return ActionCommand.Do(TryClose); }
        }

        public ICommand OkCommand
        {
            get
            {
                return ActionCommand.When(() =>
                    !string.IsNullOrEmpty(InputFilePath) && !string.IsNullOrEmpty(OutputFolderPath) &&
                    File.Exists(InputFilePath)).Do(GenerateKmz);
            }
        }

        public ICommand BrowseFileCommand
        {
            get
            {
                return ActionCommand.Do(() =>
                {
                    var dlg = new OpenFileDialog()
                    {
                        DefaultExt = "*.txt",
                        Filter = "Text documents (.txt)|*.txt",
                        InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                    };

                    if (dlg.ShowDialog() == true)
                    {
                        InputFilePath = dlg.FileName;
                        // Each browse overwrites the output folder with the input file's
                        // directory, so a different folder must be chosen after browsing.
                        OutputFolderPath = Path.GetDirectoryName(InputFilePath);
                    }
                });

            }
        }

        public ICommand BrowseOutputFolderCommand
        {
            get
            {
                return ActionCommand.Do(() => { Trace.WriteLine(string.Empty); });
            }
        }

        protected override void OnActivate()
        {
            DisplayName = FEATURE_NAME;
        }


        private void GenerateKmz()
        {
            MessageBoxViewModel.Show(IoC.Get<IKmzFileCreator>().CreateKmz(InputFilePath, OutputFolderPath), FEATURE_NAME);
            // The dialog closes right after the result is shown, with no branch on whether
            // creation succeeded.
            TryClose();
        }
    }
}
