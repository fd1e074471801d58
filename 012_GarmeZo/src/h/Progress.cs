namespace h
{
	/// <summary>
	/// Start-up state of the module's native part, one value per initialisation step
	/// (Module1.progress1 to progress4).
	/// </summary>
	internal enum Progress
	{
	}
}
