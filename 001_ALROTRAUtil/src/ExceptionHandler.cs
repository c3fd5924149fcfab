/*
 * Shows an exception in a message box holding ExceptionUtil's recursive property dump, titled by
 * the caller or left blank.
 */
using System;
using System.Windows.Forms;
namespace ALROTRA.Util
{
	public class ExceptionHandler
	{
		public ExceptionHandler()
		{
		}

		public virtual void Handle(Exception e)
		{
			Handle("", e);
		}

		public virtual void Handle(string title, Exception e)
		{
			MessageBox.Show(ExceptionUtil.ExceptionDump(e), title);
		}
	}
}
