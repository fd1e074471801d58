namespace Brivelin.PrilaZo.Threading
{
	/// <summary>
	/// Data type that a ThreadBase object shares with its sinks
	/// </summary>
	public class SharedProgressData : SharedData
	{
		private int _CurrentMaximum, _CurrentProgress, _OverallMaximum, _OverallProgress;
		private string _OverallText, _CurrentText;
		private bool _Aborted;
		public SharedProgressData()
		{
			// do nothing
		}

		/// <summary>
		/// Gets or sets the current operation maximum.
		/// </summary>
		public int CurrentMaximum
		{
			get
			{
				return LockedCopy(ref this._CurrentMaximum);
			}
			set
			{
				LockedSet(ref this._CurrentMaximum, ref value);
			}
		}

		/// <summary>
		/// Gets or sets the overall operation maximum.
		/// </summary>
		public int OverallMaximum
		{
			get
			{
				return LockedCopy(ref this._OverallMaximum);
			}
			set
			{
				LockedSet(ref this._OverallMaximum, ref value);
			}
		}

		/// <summary>
		/// Gets or sets the current operation progress as a 0-100 value. This value is calculated from the raw current progress and the current maximum.
		/// </summary>
		public int CurrentProgress
		{
			get
			{	
				ReadLock();
				if (_CurrentMaximum <= 0) 
					_CurrentMaximum = 1;

				int result = (int)((float)(_CurrentProgress) / (float)(_CurrentMaximum) * 100);
				ReadRelease();

				return result;
			}
			set
			{
				WriteLock();
				float temp = (float)value;
				if (temp > 100) temp = 100;
				if (temp < 0) temp = 0;

				_CurrentProgress = (int)((temp / 100) * _CurrentMaximum);
				WriteRelease();
			}
		}

		/// <summary>
		/// Gets or sets the overall operation progress as a 0-100 value. This value is calculated from the raw overall progress and the overall maximum.
		/// </summary>
		public int OverallProgress
		{
			get
			{				
				ReadLock();
				if (_OverallMaximum <= 0) 
					_OverallMaximum = 1;

				int result = (int)((float)(_OverallProgress) / (float)(_OverallMaximum) * 100);
				ReadRelease();

				return result;
			}
			set
			{
				WriteLock();
				float temp = (float)value;
				if (temp > 100) temp = 100;
				if (temp < 0) temp = 0;

				_OverallProgress = (int)((temp / 100) * (_OverallMaximum));
				WriteRelease();
			}
		}

		/// <summary>
		/// Gets or sets the current operation text description.
		/// </summary>
		public string CurrentText
		{
			get
			{
				return LockedCopy(ref this._CurrentText);
			}
			set
			{
				LockedSet(ref this._CurrentText, ref value);
			}
		}

		/// <summary>
		/// Gets or sets the overall operation text description.
		/// </summary>
		public string OverallText
		{
			get
			{
				return LockedCopy(ref this._OverallText);
			}
			set
			{
				LockedSet(ref this._OverallText, ref value);
			}
		}

		/// <summary>
		/// The flag that lets the thread sinks know that you want to abort an operation at its next status tick.
		/// </summary>
		public bool Aborted
		{
			get
			{
				return LockedCopy(ref this._Aborted);
			}
			set
			{
				LockedSet(ref this._Aborted, ref value);
			}
		}
	
		/// <summary>
		/// Step the current operation progress variable by one if modifying the raw value is appropriate for the application.
		/// </summary>
		public void Step()
		{
			WriteLock();
			_CurrentProgress++;
			WriteRelease();
		}

		/// <summary>
		/// Step the overall progress variable by one if modifying the raw value is appropriate for the application.
		/// The current progress variable is reset to zero.
		/// </summary>
		public void StepOverall()
		{
			WriteLock();
			_OverallProgress++;
			_CurrentProgress = 0;
			WriteRelease();
		}	

		/// <summary>
		/// Manually set the current progress variable if calculations elsewhere are decided upon for this value.
		/// </summary>
		/// <param name="currentProgress">Value to set the current progress variable to.</param>
		public void SetRawProgress(int currentProgress)
		{
			WriteLock();
			_CurrentProgress = currentProgress;
			WriteRelease();
		}

		/// <summary>
		/// Manually set the current overall progress variable if calculations elsewhere are decided upon for this value.
		/// </summary>
		/// <param name="currentOverallProgress">Value to set the current overall progress variable to.</param>
		public void SetRawProgressOverall(int currentOverallProgress)
		{
			WriteLock();
			_OverallProgress = currentOverallProgress;
			WriteRelease();
		}
	}
}
