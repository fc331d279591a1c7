/*
 * Exception whose only text, returned by ToString, is a formatted context plus four-digit hex
 * code, a caller's message, or a wrapped exception's stack trace.
 */
using System;

namespace TLSi_AssertionLibrary
{
	public class AssertionException : Exception
	{
		private string erreur;

		public AssertionException(string contexte, ushort rc)
		{
			this.erreur = string.Format("Erreur création assertion {0} : {1:X4}", contexte, rc);
		}

		public AssertionException(string message)
		{
			this.erreur = message;
		}

		public AssertionException(Exception e)
		{
			this.erreur = e.StackTrace;
		}

		public override string ToString()
		{
			return this.erreur;
		}
	}
}
