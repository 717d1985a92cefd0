namespace InTheHand.WindowsCE
{
	/// <summary>
	/// This structure represents a GUID to the WindowsCE device.
	/// </summary>
	internal sealed class CeGuid 
	{
		/// <summary>
		/// Four 32-bit fields copied in the layout that the native database calls take.
		/// </summary>
		uint Data1;
		uint Data2;
		uint Data3;
		uint Data4;

		/// <summary>
		/// A new instance has all four fields set to zero, so it compares equal to System and
		/// IsSystem returns true.
		/// </summary>
		internal CeGuid()
		{
			this.Data1 = 0;
			this.Data2 = 0;
			this.Data3 = 0;
			this.Data4 = 0;
		}

		/// <summary>
		/// Gets a GUID that represents the System.
		/// </summary>
		public static CeGuid System
		{
			get
			{
				CeGuid tmp = new CeGuid();
				tmp.Data1 = 0x0;
				tmp.Data2 = 0x0;
				tmp.Data3 = 0x0;
				tmp.Data4 = 0x0;
				return tmp;
			}
		}

		/// <summary>
		/// Gets a GUID that represents an invalid GUID.
		/// </summary>
		public static CeGuid Invalid
		{
			// The all-ones pattern is what IsInvalid tests for.
			get
			{
				CeGuid tmp = new CeGuid();
				tmp.Data1 = uint.MaxValue;
				tmp.Data2 = uint.MaxValue;
				tmp.Data3 = uint.MaxValue;
				tmp.Data4 = uint.MaxValue;
				return tmp;
			}
		}

		/// <summary>
		/// Gets a value that indicates if the current GUID represents the system.
		/// </summary>
		public bool IsSystem
		{
			get 
			{
				if (this.Data1 == 0 && this.Data2 == 0 && this.Data3 == 0 && this.Data4 == 0)
					return true;
				else
					return false;
			}
		}

		/// <summary>
		/// Gets a value that indicates whether the current GUID is invalid or uninitialized.
		/// </summary>
		public bool IsInvalid
		{
			get
			{
				if (this.Data1 == uint.MaxValue && this.Data2 == uint.MaxValue && this.Data3 == uint.MaxValue && this.Data4 == uint.MaxValue)
					return true;
				else
					return false;
			}
		}

		/// <summary>
		/// Returns a string that represnets the current GUID.
		/// </summary>
		/// <returns>A string that represents the current GUID.</returns>
		public override string ToString()
		{
			// Prints each field in decimal separated by hyphens, for example "0-0-0-0" for System.
			// This is not the usual hex GUID format.
			return this.Data1.ToString() + "-" + this.Data2.ToString() + "-" + this.Data3.ToString() + "-" + this.Data4.ToString();
		}
	}
}
