using System;

namespace InTheHand.WindowsMobile.PocketOutlook
{
#pragma warning disable 1591

    /// <summary>
    /// Notification codes for record-store changes; the values are matched as given, so they must
    /// not be renumbered.
    /// </summary>
    internal enum CeDbNotifications : uint
	{
		Created = 1025,
		DatabaseDeleted = 1026,
		RecordDeleted = 1027,
		Changed = 1030
	}

#pragma warning restore 1591
}

namespace InTheHand.WindowsCE
{
#pragma warning disable 1591

	/// <summary>
	/// Type codes in the low word of a record property value; UInt16, UInt32 and Object do not
	/// appear in the MAPI PT list.
	/// </summary>
	internal enum CeDbType : short
	{
		Int16 = 2,   // 16-bit signed integer and single character are stored as a WORD value. 
		Int32 = 3,   // 32-bit signed integer and float are stored as a DWORD value. 
		Double = 5,
        Boolean = 11,
		
		// Native CEPROPVAL Data Types
		UInt16 = 18, 
        UInt32 = 19,
		String = 31,	// A string is a null-terminated wide character string (WCHAR). 
		DateTime = 64,
		Object = 65
	}

#pragma warning restore 1591

}
