using MultiLangBase;

namespace MultiLangServices
{
	public class ProgressBarService : BindableBase
	{
		private static ProgressBarService _Service;

		private int _ProgressMax = 100;

		private int _ProgressValue;

		private string _ProgressText = "";

		private int _ProgressInternal;

		private int _ProgressStep = 1;

		public int ProgressMax
		{
			get
			{
				return _ProgressMax;
			}
			set
			{
				SetProperty(ref _ProgressMax, value, "ProgressMax");
			}
		}

		public int ProgressValue
		{
			get
			{
				return _ProgressValue;
			}
			set
			{
				SetProperty(ref _ProgressValue, value, "ProgressValue");
			}
		}

		public string ProgressText
		{
			get
			{
				return _ProgressText;
			}
			set
			{
				SetProperty(ref _ProgressText, value, "ProgressText");
			}
		}

		public int ProgressInternal
		{
			get
			{
				return _ProgressInternal;
			}
			set
			{
				_ProgressInternal = value;
				if (_ProgressInternal > ProgressMax)
				{
					return;
				}
				if (_ProgressInternal == ProgressMax)
				{
					ProgressValue = ProgressMax;
				}
				else if (_ProgressInternal - ProgressValue >= _ProgressStep || _ProgressInternal - ProgressValue <= -_ProgressStep)
				{
					ProgressValue = _ProgressInternal;
				}
			}
		}

		private ProgressBarService()
		{
		}

		public static ProgressBarService GetService()
		{
			if (_Service == null)
			{
				_Service = new ProgressBarService();
			}
			return _Service;
		}

		public void InitProgressBar(int Max, string Caption)
		{
			ProgressMax = Max;
			ProgressText = Caption;
			_ProgressInternal = 0;
			_ProgressStep = ProgressMax / 1000;
			if (_ProgressStep == 0)
			{
				_ProgressStep = 1;
			}
		}

		public void IncrementProgressBar()
		{
			ProgressInternal++;
		}

		public void SetProgressBar(int value)
		{
			ProgressInternal = value;
		}
	}
}
