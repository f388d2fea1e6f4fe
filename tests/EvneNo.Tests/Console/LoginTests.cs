/*
 * Drives the console's sign-in through a ConsoleClient from the shared "Console" collection
 * fixture. A wrong password must come back as an Ajax error. The admin's page must show the logout
 * button and the ManagePolicies permission. Logging out must answer with a redirect script, after
 * which the login form is shown again.
 */
using Xunit;

namespace EvneNo.Tests.Console
{
    [Collection("Console")]
    public class LoginTests
    {
        private readonly ConsoleSite site;

        public LoginTests(ConsoleSite site)
        {
            this.site = site;
        }

        [Fact]
        public void AdminSignsInSeesTheSectionsAndSignsOut()
        {
            ConsoleClient client = site.NewClient();
            Assert.Contains("login$userNameTextField", client.Get("Default.aspx"));
            Assert.Equal("Login failed.", (string)client.Ajax("Default.aspx", "login$okButton", "Click", null,
                "login$userNameTextField", "admin", "login$passwordTextField", "wrong")["errorMessage"]);

            client.Login("admin", "admin");
            string page = client.Get("Default.aspx");
            Assert.Contains("logoutButton", page);
            Assert.Contains("\"ManagePolicies\":", page);

            // Last takes the final script of the click's answer, which must be the redirect to the
            // console's start page.
            Assert.Equal("window.location=\"/Console/Default.aspx\";", (string)client.Ajax("Default.aspx", "logoutButton", "Click")["scripts"].Last);
            Assert.Contains("login$userNameTextField", client.Get("Default.aspx"));
            Assert.DoesNotContain("id=\"logoutButton\"", client.Get("Default.aspx"));
        }
    }
}
