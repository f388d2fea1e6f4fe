/*
 * Loads an RTF license stored as a resource of the CustomUI assembly into the page's rich text
 * box, parsing it into a fresh FlowDocument.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.IO;
using System.Windows.Resources;

namespace EvneNo.Setup.CustomUI.Controls
{
    public partial class LicenseAgreement : UserControl
    {
        private bool licenseLoaded = false;
        public LicenseAgreement()
        {
            InitializeComponent();
        }

        public void LoadLicense()
        {
            if (!licenseLoaded)
            {
                // This pack URI resolves Resources/license.rtf inside the CustomUI assembly.
                StreamResourceInfo sr = Application.GetResourceStream(new Uri("pack://application:,,,/CustomUI;component/Resources/license.rtf", UriKind.Absolute));
                FlowDocument doc = new FlowDocument();
                TextRange range = new TextRange(doc.ContentStart, doc.ContentEnd);
                // The stream is parsed as RTF into the new document.
                range.Load(sr.Stream, System.Windows.DataFormats.Rtf);
                this.richTextBox1.Document = doc;
            }
        }
    }
}
