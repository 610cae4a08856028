/*
 * A pager with previous and next buttons. Setting PageTotal resets the position to 1, and each
 * click moves one page, relabels both buttons with the pages left on each side, and raises
 * PageChange with the new page number. Reset relabels without raising the event.
 */
using System;
using System.Windows.Forms;

namespace EDGE.CustomForms.Controls
{
	public partial class NavigationControl : UserControl
	{
		public class PageChangeEventArgs : EventArgs {
			private int _pageNumber = 1;
			public PageChangeEventArgs(int pageNumber) { _pageNumber = pageNumber; }

			public int PageNumber { get { return _pageNumber; } }
		}

		private int _currentPos = 1;
		private int _pageTotal = 0;

		public event EventHandler<PageChangeEventArgs> PageChange;

		public NavigationControl()
		{
			InitializeComponent();
		}

		public int PageTotal 
		{
			get { return _pageTotal; }
			set 
			{ 
				_pageTotal = value;
				Reset(1);
			}
		}

		public void Reset(int position=1)
		{
			// Any out-of-range position falls back to 1, including every position when PageTotal
			// is 0.
			if (position < 1 || position > _pageTotal)
				position = 1;
			_currentPos = position;
			UpdateButtonsText();
		}

		private void UpdateButtons() {
			UpdateButtonsText();
			if (PageChange != null)
				PageChange(this, new PageChangeEventArgs(_currentPos));

		}

		private void UpdateButtonsText() {
			_leftUltraButton.Enabled = _currentPos > 1;
			// At page 3 of 5, the left button reads "<(2)" and the right reads "(2)>".
			_leftUltraButton.Text = string.Format("<({0})", _currentPos - 1);
			_rightUltraButton.Enabled = _currentPos < _pageTotal;
			_rightUltraButton.Text = string.Format("({0})>", _pageTotal - _currentPos);
		}


		private void LeftUltraButton_Click(object sender, EventArgs e)
		{
			// The left button is disabled at page 1, which keeps this from going below 1.
			_currentPos--;
			UpdateButtons();
		}

		private void _rightUltraButton_Click(object sender, EventArgs e)
		{
			_currentPos++;
			UpdateButtons();
		}
	}
}
