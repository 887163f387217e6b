/*
 * Implements IXMLFileLoader over one file path stored by the constructor. The settings readers and
 * the writer each create one.
 */
using System;

namespace CSVConverter.DataAccessFromXMLFile.XMLDataAccess
{
    public class XMLFileLoader : IXMLFileLoader
    {
        private string _filePath;

        public XMLFileLoader(string filePath)
        {
            _filePath = filePath;
        }

        public string LoadFile()
        {
            throw new NotImplementedException();
        }
    }
}
