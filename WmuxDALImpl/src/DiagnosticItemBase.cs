/*
 * Base for report sections. Each subclass gathers data, appends delimited text to its own
 * StringBuilder, flushes it through one writer shared by every item, then answers through a
 * callback. The expected order is: reset state, CreateDiagnosticItemHeader, append rows with
 * AddLine or directly, WriteDataToFile to set OperationStatus, then SendFinishReport. Status and
 * Errors raise property-change notifications for binding.
 */
using System;
using System.Text;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    /// <summary>
    /// Represents entity used for report generation.
    /// </summary>
    // ReSharper disable once InconsistentNaming
    // ReSharper disable once UnusedMember.Global
    internal abstract class DiagnosticItemBase : Model, IDiagnosticItem
    {
        private string _status;

        private string _errors;
          
        /// <summary>
        /// Column separator used by AddLine and the subclasses; it defaults to a tab and can be
        /// replaced through the write-only Delimeter property.
        /// </summary>
        protected string m_delimeter = "\t";

        protected StringBuilder m_mainStringBuilder;
        /// <summary>
        /// Static, so the first item constructed creates the writer and every later item reuses it.
        /// </summary>
        internal static IOutFile _fileWriter;
        protected ResultCallback<bool> _reportCallback;
        protected int _deviceCounter;
        protected bool _isCollectDataFinished;
        protected IRuntimeSettings _settings;

        public abstract void CollectDataFromDevices(ResultCallback<bool> resultCallback);

        
        public bool OperationStatus { get; protected set; }

        
        public string ErrorString { get; protected set; }

        
        public bool IsCollectDataFinished { get; set; }

        public string Delimeter
        {
            set { m_delimeter = value; }
        }

        protected DiagnosticItemBase(string name)
        {
            Name = name;
            IsSelected = true;

            Status = string.Empty;
            Errors = string.Empty;

            if (m_mainStringBuilder == null)
                m_mainStringBuilder = new StringBuilder();
            if (_fileWriter == null)
                _fileWriter = IoC.Get<IDataAccess>().OutFileWriter.GetFileWriter();

            _settings = IoC.Get<IRuntimeSettings>();
        }

        
        public bool IsSelected { get; set; }

        
        public string Status
        {
            get { return _status; }
            set
            {
                _status = value;
                OnPropertyChanged(() => Status);
            }
        }

        
        public string Errors
        {
            get { return _errors; }
            set
            {
                _errors = value;
                OnPropertyChanged(() => Errors);
            }
        }

        protected void SendFinishReport(ResultCallback<bool> outCallback)
        {
            // A non-empty ErrorString becomes an Error with no inner details, and Responce carries
            // OperationStatus, so both must be set before this is called.
            var err = string.IsNullOrEmpty(ErrorString) ? null : new Error(ErrorString, null);

            var reportResponce = new AsyncResponceEventArgs<bool>
            {
                Error = err,
                Responce = OperationStatus
            };

            outCallback(reportResponce);
        }

        protected void CreateDiagnosticItemHeader()
        {
            if (m_mainStringBuilder == null) 
                return;

            // Emits a blank line, the item name and one more blank line, which separates sections
            // in the shared output.
            m_mainStringBuilder.Append(Environment.NewLine + Name + Environment.NewLine + Environment.NewLine);
        }

        protected virtual bool WriteDataToFile()
        {
            try
            {
                _fileWriter.WriteToFile(m_mainStringBuilder.ToString());
            }
            catch (Exception)
            {
                // Any write exception is swallowed and shows up only as a false result.
                return false;
            }
            finally
            {
                // Runs on success and on failure, so buffered text is dropped if the write fails
                // and the builder starts empty for the next section.
                m_mainStringBuilder.Clear();
            }

            return true;
        }

        protected void AddLine(string header, string val)
        {
            // Writes one row as header, delimiter, value and line break; AddLine("Band:", "X")
            // yields Band:, a tab, X and a newline.
            m_mainStringBuilder.Append(header);
            m_mainStringBuilder.Append(m_delimeter);
            m_mainStringBuilder.Append(val);
            m_mainStringBuilder.Append(Environment.NewLine);
        }

        public void Dispose()
        {
            if (m_mainStringBuilder != null)
                m_mainStringBuilder.Clear();

            // With the builder null, AddLine, WriteDataToFile and direct appends would throw if
            // the item were used again.
            m_mainStringBuilder = null;

            // Closes the static writer, which every other item also uses.
            if (_fileWriter != null)
                _fileWriter.CloseFile();
        }
    }
}
