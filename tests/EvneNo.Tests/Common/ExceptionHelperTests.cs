/*
 * Tests ExceptionHelper's policies. The default one rethrows an InformationException unchanged and
 * logs any other error; with true it throws an InformationException carrying GenericErrorMessage.
 * The data-access policy rethrows, the Replace policy throws a new InformationException, and
 * HandleApplicationError logs. Logging tests look for a fresh Guid in the shared log, so older
 * entries cannot make them pass.
 */
using System;
using System.IO;
using Xunit;

namespace EvneNo.Tests.Common
{
    public class ExceptionHelperTests
    {
        /// <summary>
        /// The file the logging tests read back, expected under the run's base directory.
        /// </summary>
        private static string LogFile
        {
            get { return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "logs/tests.log"); }
        }

        [Fact]
        public void WebPolicyRethrowsInformationForTheUser()
        {
            // The message is a format string with arguments, so '{0}' becomes 'x'.
            var ex = new InformationException("The '{0}' name is taken.", "x");
            var thrown = Assert.Throws<InformationException>(() => ExceptionHelper.HandleException(ex));
            Assert.Same(ex, thrown);
            Assert.Equal("The 'x' name is taken.", thrown.Message);
        }

        [Fact]
        public void WebPolicyLogsOtherErrorsAndHidesThemBehindTheGenericMessage()
        {
            string marker = Guid.NewGuid().ToString();
            // Without the flag, the error is only logged and nothing is thrown.
            ExceptionHelper.HandleException(new InvalidOperationException(marker));
            Assert.Contains(marker, File.ReadAllText(LogFile));

            var thrown = Assert.Throws<InformationException>(() => ExceptionHelper.HandleException(new InvalidOperationException(), true));
            Assert.Equal(ExceptionHelper.GenericErrorMessage, thrown.Message);
        }

        [Fact]
        public void DataAccessPolicyRethrowsAndReplacePolicyThrowsTheNewException()
        {
            Assert.Throws<DataProcessingException>(() => ExceptionHelper.HandleException(new DataProcessingException("x"), ExceptionHelper.DataAccessPolicyName));
            var thrown = Assert.Throws<InformationException>(() => ExceptionHelper.HandleException(new TimeoutException(), "Replace"));
            Assert.Equal("Replaced.", thrown.Message);
        }

        [Fact]
        public void ApplicationErrorsAreLoggedWithTheirContext()
        {
            string marker = Guid.NewGuid().ToString();
            // The entry is expected to carry the [Internal] heading and the exception's message.
            ExceptionHelper.HandleApplicationError(new MelvizaException(marker));
            string log = File.ReadAllText(LogFile);
            Assert.Contains("[Internal] An unhandled exception was thrown.", log);
            Assert.Contains(marker, log);
        }
    }
}
