// wrapper for CEMAPI

using System;

namespace InTheHand.Mapi
{
#pragma warning disable 1591

/// <summary>
/// Property type codes; each value forms the low 16 bits of a MessageProperty tag.
/// </summary>
internal enum PT : int
{
	UNSPECIFIED = 0,    //Type doesn't matter to caller
	NULL = 1,           //Null property value (for place holders)
	I2 = 2,             //16-bit signed value
	LONG = 3,           //32-bit signed value
	R4 = 4,             //4-byte floating point
	DOUBLE = 5,         //Floating point double
	CURRENCY = 6,       //Currency
	APPTIME = 7,        //Application time
	ERROR = 10,         //32-bit error value
	BOOLEAN = 11,       //16-bit boolean (non-zero true)
	/// <summary>
	/// Shares 11 with BOOLEAN, so both names denote one value.
	/// </summary>
	BOOLEAN_DESKTOP = 11,
	OBJECT = 13,        //Embedded object
	I8 = 20,            //Eight-byte integer stored in pc byte order
	STRING8 = 30,      //Pointer to 8-bit null termininated string
	UNICODE = 31,      //Pointer to 16-bit UNICODE string, null-terminated
	SYSTIME = 64,       //Date and time
	CLSID = 72,         //GUID
	BINARY = 258,       //Uninterpreted (counted byte array)
	/// <summary>
	/// Aliases share their target's value, so switching on both names in one switch will not
	/// compile.
	/// </summary>
	SHORT = I2	,       //Alternate spelling for I2
    I4 = LONG,          //Alternate spelling for I4
    FLOAT = R4,         //Alternate spelling for R4
    R8 = DOUBLE,        //Alternate spelling for R8
    LONGLONG = I8,      //Alternate spelling for I8
    TSTRING = UNICODE	//Alternate spelling for LPUNICODE
}

/// <summary>
/// Same numeric codes as PT, narrowed to short; String is 31, the Unicode form.
/// </summary>
internal enum MessagePropertyType : short
{
	Unspecified = 0,
	Null = 1,
	Int16 = 2,
	Int32 = 3,
	Single = 4,
	Double = 5,
	Currency = 6,
	AppTime = 7,
	Error = 10,
	Boolean = 11,
	Object = 13,
	Int64 = 20,
	String = 31,
	SysTime = 64,
	Clsid = 72,
	Binary = 258
}

    internal enum Bookmark
{
	Beginning = 0,
	Current = 1,
	End = 2
}

	/// <summary>
	/// Each tag is the property id shifted into the high 16 bits plus the PT type in the low 16.
	/// Example: DisplayName is 0x3001 &lt;&lt; 16 + 31 = 0x3001001F.
	/// </summary>
	internal enum MessageProperty : uint
	{
		/// <summary>
		/// Null is a bare 1 and follows the id-plus-type layout of the other tags only by chance.
		/// </summary>
		Null = 1,
		DisplayName = (0x3001u << 16) + (uint)PT.TSTRING,
		RecipientType = (0x0C15u << 16) + (uint)PT.LONG,
        AddressType = (0x3002u << 16) + (uint)PT.TSTRING,
        EmailAddress = (0x3003u << 16) + (uint)PT.TSTRING,
		/// <summary>
		/// Entry ids are BINARY, so the low word is 258, which is 0x0102.
		/// </summary>
		EntryID = (0x0FFFu << 16) + (uint)PT.BINARY,
		Subject = (0x0037u << 16) + (uint)PT.TSTRING,
		ServiceName = (0x3D09u << 16) + (uint)PT.TSTRING,
		TransportName = (0x8117u << 16) + (uint)PT.TSTRING,
		RowID = (0x3000u << 16) + (uint)PT.LONG,
		MessageSize = (0x0E08u << 16) + (uint)PT.LONG,
		AttachmentMethod = (0x3705u << 16) + (uint)PT.LONG,
		ContentLength = (0x0009u << 16) + (uint)PT.LONG,
        AttachmentFilename = (0x3704u << 16) + (uint)PT.TSTRING,
		SenderEmailAddress = (0x0C1Fu << 16) + (uint)PT.TSTRING,
		SenderName = (0x0C1Au << 16) + (uint)PT.TSTRING,
		Body = (0x1000u << 16) + (uint)PT.TSTRING,
		Importance = (0x0017u << 16) + (uint)PT.LONG,
		MessageClass = (0x001Au << 16) + (uint)PT.TSTRING,
		MessageFlags = (0x0E07u << 16) + (uint)PT.LONG,
		MessageDeliveryTime = (0x0E06u << 16) + (uint)PT.SYSTIME,
		LastModificationTime = (0x3008u << 16) + (uint)PT.SYSTIME,
		AttachmentDataBin = (0x3701u << 16) + (uint)PT.BINARY,
		AttachmentSize = (0x0E20u << 16) + (uint)PT.LONG,
		AttachmentNumber = (0x0E21u << 16) + (uint)PT.LONG,
		Priority = (0x0026u << 16) + (uint)PT.LONG,
		HasAttachments = (0x0E1Bu << 16) + (uint)PT.BOOLEAN,
		Security = (0x0034u << 16) + (uint)PT.LONG,
		OriginalSensitivity = (0x002Eu << 16) + (uint)PT.LONG,
		MessageStatus = (0x0E17u << 16) + (uint)PT.LONG,
		ParentEntryID = (0x0E09u << 16) + (uint)PT.BINARY,
		SubjectPrefix = (0x003Du << 16) + (uint)PT.TSTRING,
		IpmInboxEntryID = (0x8106u << 16) + (uint)PT.BINARY,
		IpmOutboxEntryID = (0x35E2u << 16) + (uint)PT.BINARY,
        IpmSentmailEntryID = (0x35E4u << 16) + (uint)PT.BINARY,
        IpmSubtreeEntryID = (0x35E0u << 16) + (uint)PT.BINARY,
        IpmWasteBasketEntryID = (0x35E3u << 16) + (uint)PT.BINARY,
		IpmDraftsEntryID = (0x8104u << 16) + (uint)PT.BINARY
	}

#pragma warning restore 1591
}
