namespace C1.Win
{
	/// <summary>
	/// Interface which provides display of standard control's support info when compiled with C1 Compact Framework Support.
	/// </summary>
	internal interface IC1CompactSupportInfo
	{
		/// <summary>
		/// Settable text shown as the control's support information.
		/// </summary>
		string SupportInfo { get; set; }
	}
}
