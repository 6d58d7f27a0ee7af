/*
 * Appends timestamped lines to a shared log writer, opening it on first use; unless a message
 * starts with "!", nothing is written while modOBVATOSubs.DoProto is false. The message "del"
 * deletes the log instead, and any exception is swallowed.
 */
using System;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace RenreDex
{
	[StandardModule]
	public sealed partial class modWriteLog
	{
		public static System.IO.FileStream fsLOG;
		public static System.IO.StreamWriter sLOG;
		public static void WriteLOG(string strMsg, bool WithFlush = false, int LogLevel = 0)
		{
			bool forceBang = true;
			try
			{
				if ((strMsg.StartsWith("!") & forceBang))
					;
				else if ((((!modOBVATOSubs.DoProto ? 1 : 0) | 0) != 0))
					return;

				if (Operators.CompareString(strMsg, "del", false) == 0)
					DeleteLOG(true);
				else
				{
					if (fsLOG == null)
						OpenLOG();
					// Markers expand: "^" becomes 75 carets plus a line break; "-" or "~" becomes
					// 30 copies of itself.
					if (Operators.CompareString(strMsg, "^", false) == 0)
						strMsg = Strings.StrDup(75, "^") + "\r\n";
					else if (Operators.CompareString(strMsg, "-", false) == 0 || Operators.CompareString(strMsg, "~", false) == 0)
						strMsg = Strings.StrDup(30, strMsg);

					sLOG.WriteLine(Strings.Format(DateAndTime.Now, "General Date") + " - " + strMsg);
					// Messages starting with "!" are flushed at once, as are calls passing
					// WithFlush.
					if ((WithFlush | strMsg.StartsWith("!")))
						sLOG.Flush();
				}
			}
			catch (Exception exc)
			{
				ProjectData.SetProjectError(exc);
				Exception ex = exc;
				ProjectData.ClearProjectError();
			}
		}
	}
}
