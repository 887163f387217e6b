using System;
using Common.ExportToIGES;
using Xunit;

namespace CommonExportToIGES.Tests
{
    /// <summary>
    /// Every method of 019 names System.Windows.MessageBox, which Mono cannot load: the test runs
    /// where WPF loads (Windows) and is skipped elsewhere.
    /// </summary>
    public sealed class WhereWpfLoadsFactAttribute : FactAttribute
    {
        public WhereWpfLoadsFactAttribute()
        {
            if (Type.GetType("System.Windows.MessageBox, PresentationFramework, Version=4.0.0.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35") == null)
                Skip = "WPF (PresentationFramework) does not load here";
        }
    }

    public class ExportToIgesTests
    {
        // The 26th field passes column 72: its cut record and the last record are numbered 1 and 2.
        [WhereWpfLoadsFact]
        public void EachGlobalRecordGetsItsOwnSequenceNumber()
        {
            var export = new clsExportToIges();
            export.Header.DescriptorIndicatingApplicationProtocol = "AP214";
            var lines = export.CreateIGESFormattedHeaderLines();
            Assert.Equal(2, lines.Count);
            Assert.EndsWith("5HG      1", lines[0]);
            Assert.Equal("AP214;".PadRight(72) + "G      2", lines[1]);
        }
    }
}
