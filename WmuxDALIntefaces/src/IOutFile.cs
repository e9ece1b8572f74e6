/*
 * Opens a file with a caption and an append flag, writes string content and closes it; each of
 * these calls returns a bool.
 */
namespace WmuxDALIntefaces
{
    public interface IOutFile
    {
        bool OpenFile(string path, string caption, bool isAppend);
        bool CloseFile();
        bool WriteToFile(string content);
        void Dispose();
        IOutFile GetFileWriter();

    }
}
