using System;

namespace InTheHand.WindowsMobile.PocketOutlook
{
	/// <summary>
	/// Represents exceptions that are thrown during the operation of PocketClasses.
	/// </summary>
	public class PocketOutlookException : ApplicationException
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="PocketOutlookException"/> class.
		/// </summary>
		public PocketOutlookException() 
			: base()
		{
		}
		/// <summary>
		/// Initializes a new instance of the <see cref="PocketOutlookException"/> class with 
		/// a specified error message.
		/// </summary>
		/// <param name="message">The message that describes the error.</param>
		public PocketOutlookException(string message) 
			: base(message)
		{
		}
		/// <summary>
		/// Initializes a new instance of the <see cref="PocketOutlookException"/> class with a specified 
		/// error message and a reference to the inner exception that is the cause of this exception.
		/// </summary>
		/// <param name="message">The error message that explains the reason for the exception.</param>
		/// <param name="innerException">The exception that is the cause of the current exception. If the innerException 
		/// parameter is not a null reference, the current exception is raised in a catch block that 
		/// handles the inner exception.</param>
		public PocketOutlookException(string message, Exception innerException) 
			: base(message, innerException)
		{
		}
	}
}
