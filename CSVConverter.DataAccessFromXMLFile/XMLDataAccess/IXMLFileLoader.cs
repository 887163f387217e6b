/*
 * Defines loading a file's content as a string, held by the settings readers and writers.
 */
namespace CSVConverter.DataAccessFromXMLFile.XMLDataAccess
{
    public interface IXMLFileLoader
    {
        string LoadFile();
    }
}
