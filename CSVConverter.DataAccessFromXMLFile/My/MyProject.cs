namespace CSVConverter.DataAccessFromXMLFile.My {

    /// <summary>
    /// The access to the My objects that a VB project generates: here only Computer, which the
    /// readers use for My.MyProject.Computer.FileSystem.
    /// </summary>
    internal static class MyProject {

        private static readonly global::System.Threading.ThreadLocal<MyComputer> m_Computer =
            new global::System.Threading.ThreadLocal<MyComputer>(() => new MyComputer());

        internal static MyComputer Computer {
            get { return m_Computer.Value; }
        }
    }
}
