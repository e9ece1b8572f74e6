//The file IIOFormat defines Interface of Output formats of RTVLOGS and Active Alarms

namespace WmuxMVCInterfaces
{
    using WmuxCommonCS;

    //This interface defines the output formats of RTVLOGS and Active Alarms
    public interface IOutput
    {
        //Open the output file format
        bool LogToFile { get; set;  } 
        /// <summary>
        /// When bAppend is false an existing file is overwritten; Caption is written as the header.
        /// </summary>
        bool OpenFile(string sFilePath, string Caption, bool bAppend); 

        /// <summary>
        /// Write calls need OpenFile to have succeeded first, and CloseFile must follow so data
        /// reaches the file.
        /// </summary>
        bool WriteToFile(string m_StringBuilder);

        //Close the output file
        bool CloseFile(); 

        //Public properties
        string FilePath { get; }

        //Dispose the output object
        void Dispose(); 
    }
   
}
