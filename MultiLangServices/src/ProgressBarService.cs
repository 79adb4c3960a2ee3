using MultiLangBase;

namespace MultiLangServices
{
    /// <summary>
    /// This service is used as the data context for a progress bar.
    /// It is a singleton; the instance is obtained through the GetService method.
    /// </summary>
    public class ProgressBarService : BindableBase
    {
        private static ProgressBarService _Service = null;

        private int _ProgressMax = 100;
        /// <summary>
        /// Gets/sets the maximum progress value.
        /// </summary>
        public int ProgressMax
        {
            get { return _ProgressMax; }
            set
            {
                SetProperty(ref _ProgressMax, value);
            }
        }

        private int _ProgressValue = 0;
        /// <summary>
        /// Gets/sets the current progress value.
        /// </summary>
        public int ProgressValue
        {
            get { return _ProgressValue; }
            set
            {
                SetProperty(ref _ProgressValue, value);
            }
        }

        private string _ProgressText = "";
        /// <summary>
        /// Gets/sets the title of the progress.
        /// </summary>
        public string ProgressText
        {
            get { return _ProgressText; }
            set
            {
                SetProperty(ref _ProgressText, value);
            }
        }

        /// <summary>
        /// This class is a singleton.
        /// You get the global instance by invoking the static GetService method
        /// </summary>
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

        /// <summary>
        /// Sets the properties and resets the internal values used for a progress calculation.
        /// </summary>
        /// <param name="Max"></param>
        /// <param name="Caption"></param>
        public void InitProgressBar (int Max, string Caption)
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

        /// <summary>
        /// Increments the current progress value by 1.
        /// </summary>
        public void IncrementProgressBar ()
        {
            ProgressInternal++;
        }

        /// <summary>
        /// Sets a new value for the progress value, up to the maximum value.
        /// </summary>
        /// <param name="value"></param>
        public void SetProgressBar (int value)
        {
            ProgressInternal = value;
        }

        int _ProgressInternal = 0;
        int _ProgressStep = 1;
        /// <summary>
        /// Gets/sets the progress internal value.
        /// </summary>
        public int ProgressInternal
        {
            get
            {
                return _ProgressInternal;
            }
            set
            {
                _ProgressInternal = value;
                if (_ProgressInternal <= ProgressMax)
                {
                    if (_ProgressInternal == ProgressMax)
                    {
                        ProgressValue = ProgressMax;
                    }
                    else
                    {
                        if ( _ProgressInternal - ProgressValue >= _ProgressStep || 
                            _ProgressInternal - ProgressValue <= -_ProgressStep )
                        {
                            ProgressValue = _ProgressInternal;
                        }
                    }
                }
            }
        }
    }
}
