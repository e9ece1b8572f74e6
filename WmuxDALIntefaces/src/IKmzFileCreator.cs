/*
 * Creates a KMZ from an input file path into an output folder and returns a string.
 */
namespace WmuxDALIntefaces
{
    public interface IKmzFileCreator
    {
        string CreateKmz(string inputFilePath, string outputFolderPath);
    }
}
