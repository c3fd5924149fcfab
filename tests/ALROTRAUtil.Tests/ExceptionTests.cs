/*
 * Checks how ExceptionUtil joins messages and dumps exceptions, and that ExceptionHandler.Handle
 * shows a modal form titled with its first argument.
 */
using System;
using System.Windows.Forms;
using Xunit;

namespace ALROTRA.Util.Tests
{
	public class ExceptionTests
	{
		[Fact]
		public void DumpsPropertiesAndInnerExceptionsAndJoinsMessages()
		{
			Exception ex = new ApplicationException("Outer", new InvalidOperationException("Inner."));
			// The inner message already ends in a full stop, so no second one is added.
			Assert.Equal("Outer. Inner.", ExceptionUtil.GetAllMessages(ex));
			string dump = ExceptionUtil.ExceptionDump(ex);
			Assert.StartsWith("ApplicationException", dump);
			Assert.Contains("Message: Outer", dump);
			Assert.Contains("InnerException: InvalidOperationException", dump);
			Assert.Contains(" Message: Inner.", dump);
		}

		[Fact]
		public void HandlerShowsTheDumpUnderTheTitle()
		{
			string shown = null;
			// Handle does not return while its modal form is open, so a timer on the same message
			// loop reads the title and closes the form.
			Timer closer = new Timer();
			closer.Interval = 100;
			closer.Tick += delegate
			{
				// The open forms are copied first because closing one changes
				// Application.OpenForms.
				foreach (Form form in new System.Collections.ArrayList(Application.OpenForms))
					if (form.Modal)
					{
						shown = form.Text;
						form.DialogResult = DialogResult.OK;
					}
			};
			closer.Start();
			new ExceptionHandler().Handle("Saving failed", new ApplicationException("Disk full"));
			closer.Dispose();
			Assert.Equal("Saving failed", shown);
		}
	}
}
