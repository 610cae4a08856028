/*
 * Edits the time of day of a stored DateTime through a docked text editor. Setting the control's
 * Text parses it and shows only HH:mm in the editor. Leaving the editor turns short digit input
 * into "HH:mm" and moves its hour and minute into the stored date. The result is then written back
 * to Text while _setInternalValue is true, so the TextChanged handler skips reparsing it.
 */
using System;
using System.Windows.Forms;

namespace EDGE.Extra.Controls
{
    public partial class TimeControl : UserControl
    {
        /// <summary>
        /// True only while ultraTextEditor1_Leave writes Text, so TimeControl_TextChanged ignores
        /// that change.
        /// </summary>
        private bool _setInternalValue;
        /// <summary>
        /// Scratch target for both TryParse calls; it is only read after a successful parse.
        /// </summary>
        private DateTime _tempDateTime;
        private DateTime _currentDateTime;

        public DateTime DateTime
        {
            get
            {
                return _currentDateTime;
            }
        }

        public TimeControl()
        {
            InitializeComponent();

            this.ultraTextEditor1.Leave += new EventHandler(ultraTextEditor1_Leave);

            this.TextChanged += new EventHandler(TimeControl_TextChanged);

        }

        private void TimeControl_TextChanged(object sender, EventArgs e)
        {
            if (!_setInternalValue)
            {
                string time = this.Text;
                if (!string.IsNullOrEmpty(time))
                {

                    // The full parsed date and time is stored, but the editor shows only hours and
                    // minutes; unparseable text clears the editor and keeps _currentDateTime
                    // unchanged.
                    if (DateTime.TryParse(time, out _tempDateTime))
                    {
                        _currentDateTime = _tempDateTime;
                        this.ultraTextEditor1.Text = this.FormatTime(_tempDateTime.ToString("HH:mm"));
                    }
                    else
                    {
                        this.ultraTextEditor1.Text = string.Empty;
                    }
                }
                else
                {
                    this.ultraTextEditor1.Text = this.Text;
                }
            }

        }

        private void ultraTextEditor1_Leave(object sender, EventArgs e)
        {
            string timeString = FormatTime(this.ultraTextEditor1.Text);
            this.ultraTextEditor1.Text = timeString;

            if (DateTime.TryParse(timeString, out this._tempDateTime))
            {
                // Keeps the stored date and replaces the time, with seconds zeroed; if nothing was
                // stored yet, the date is that of default(DateTime), 0001-01-01.
                var setDateTime = new DateTime(this._currentDateTime.Year, this._currentDateTime.Month, this._currentDateTime.Day, this._tempDateTime.Hour, this._tempDateTime.Minute, 0);
                this._currentDateTime = setDateTime;
            }

            this._setInternalValue = true;

            this.Text = timeString;

            this._setInternalValue = false;
        }

        /// <summary>
        /// Pure digit input: longer than 4 gives "00:00", 4 gives "1230" -&gt; "12:30", 3 gives
        /// "930" -&gt; "09:30", and 1 or 2 digits are read as an hour. Input of digits with at most
        /// one colon is returned unchanged, anything else gives "00:00", and an empty string counts
        /// as digits and comes back empty.
        /// </summary>
        private string FormatTime(string s)
        {
            string returnString = s;

            int timeLength = 0;
            timeLength = s.Length;

            if (this.IsDigitsOnly(s))
            {
                if (timeLength > 4)
                {
                    returnString = "00:00";
                }
                else if (timeLength == 4)
                {
                    if (IsValidTime(s))
                    {
                        returnString = s.Insert(2, ":");
                    }
                    else
                    {
                        returnString = "00:00";
                    }
                }
                else if (timeLength == 3)
                {
                    if (IsValidTime(s))
                    {
                        returnString = "0" + s.Insert(1, ":");
                    }
                    else
                    {
                        returnString = "00:00";
                    }
                }
                else if (timeLength == 1 || timeLength == 2)
                {
                    returnString = ProvideSubstituteTime(s, timeLength);
                }
            }
            else if (!IsDigitsOnlyWithColon(s))
            {
                return "00:00";
            }

            return returnString;
        }

        /// <summary>
        /// Allows any digits around a single colon, so "99:99" comes back from FormatTime
        /// unchanged; its later TryParse fails and the stored time is left as is.
        /// </summary>
        private bool IsDigitsOnlyWithColon(string str)
        {
            int colonCount = 0;
            foreach (char c in str)
            {
                if (c.Equals(':'))
                {
                    colonCount++;
                }
                else if (c < '0' || c > '9')
                {
                    return false;
                }
            }

            if (colonCount > 1)
            {
                return false;
            }

            return true;
        }

        private bool IsDigitsOnly(string str)
        {
            foreach (char c in str)
            {
                if (c < '0' || c > '9')
                {
                    return false;
                }
            }

            return true;
        }

        private bool IsValidTime(string str)
        {

            int i = Convert.ToInt32(str);
            // Second-to-last digit is the tens of minutes and must be below 6: "2359" passes,
            // "1275" and "960" fail, and "2400" fails the first test.
            int minute = Convert.ToInt32(str[str.Length - 2].ToString());

            if (i < 2400 && minute < 6)
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// An hour only: "7" -&gt; "07:00", "15" -&gt; "15:00", while "24" -&gt; "00:00".
        /// </summary>
        private string ProvideSubstituteTime(string str, int length)
        {
            string tempString = "";
            int tempTime = Convert.ToInt32(str);

            if (length == 2)
            {
                if (tempTime > 23)
                {
                    tempString = "00:00";
                }
                else
                {
                    tempString = str + ":00";
                }
            }

            if (length == 1)
            {
                tempString = "0" + str + ":00";
            }

            return tempString;
        }

    }
}
