/*
 * Fills the final wizard page by setting the view model's FinishedTitle and FinishedDocument.
 * ShowFailed builds a single-paragraph error document in code. ShowCompleted formats a XAML
 * FlowDocument string with the local host name in the console link. It then parses that string
 * into a new FlowDocument through a TextRange.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Text;
using System.IO;
using System.Windows.Documents;
using System.Net;

namespace EvneNo.Setup.CustomUI.Controls
{
    public partial class Finished : UserControl
    {
        public Finished()
        {
            InitializeComponent();
        }

        public void ShowFailed()
        {
            ((SessionViewModel)this.DataContext).FinishedTitle = "Setup Failed";

            // The failure text is one 12-point paragraph, with no markup parsing involved.
            Paragraph p = new Paragraph();
            p.FontSize = 12;
            p.Inlines.Add(new Run("The setup wizard encountered an error. Please consult the deployment guide or contact EvneNo Support."));

            FlowDocument doc = new FlowDocument();
            doc.Blocks.Add(p);

            ((SessionViewModel)this.DataContext).FinishedDocument = doc;
        }

        public void ShowCompleted()
        {
            ((SessionViewModel)this.DataContext).FinishedTitle = "Setup Completed";
            
            // string.Format replaces {0} with Dns.GetHostName(). Doubled quotes are
            // verbatim-string escapes, and any literal brace added to this markup would need
            // doubling or Format would throw.
            string doc = string.Format(@"
		    <FlowDocument
					xmlns=""http://schemas.microsoft.com/winfx/2006/xaml/presentation""
					xmlns:x=""http://schemas.microsoft.com/winfx/2006/xaml""
					FontSize=""12"">
		    <Paragraph FontSize=""16"">
		        <Bold>Additional Deployment Steps:</Bold>
		    </Paragraph>

		    <List>
		        <ListItem>
		            <Paragraph>A registry entries (*.reg) file was generated for you at C:\Program Files\EvneNo Console\Client Settings.
		                <LineBreak/>
		            </Paragraph>
		        </ListItem>
		        <ListItem>
		            <Paragraph>Verify the correct host address defined for ""serverUrl"" in the registry file.
		                <LineBreak/>
		            </Paragraph>
		        </ListItem>
		        <ListItem>
		            <Paragraph>Apply these configuration settings to each EvneNo client.
		                <LineBreak/>
		            </Paragraph>
		        </ListItem>
		    </List>
		    <Paragraph>
		        You may launch the Console by browsing to <Hyperlink>http://{0}/Console/Default.aspx</Hyperlink>. The default username is ""admin"".
		    </Paragraph>
		</FlowDocument>", Dns.GetHostName());

            FlowDocument fd = new FlowDocument();
            // ASCIIEncoding replaces each non-ASCII character with '?', so the text and the host
            // name must stay ASCII to show correctly.
            using (MemoryStream ms = new MemoryStream(new ASCIIEncoding().GetBytes(doc)))
            {
                TextRange range = new TextRange(fd.ContentStart, fd.ContentEnd);
                // Loading with DataFormats.Xaml parses the string and replaces the empty content
                // of fd.
                range.Load(ms, System.Windows.DataFormats.Xaml);
            }

            ((SessionViewModel)this.DataContext).FinishedDocument = fd;
        }
    }
}
