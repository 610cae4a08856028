// Stand-in for the Infragistics grid control (Infragistics.Win.UltraWinGrid.UltraGrid): band 0 is shown and edited through a Windows Forms DataGridView.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
	public partial class UltraGrid : UltraGridBase
	{
		private readonly DataGridView _view;
		private readonly HashSet<Control> _hookedEditors = new HashSet<Control>();
		private readonly List<UltraGridRow> _pendingDeletes = new List<UltraGridRow>();
		private bool _refreshPosted, _building, _beginningEdit, _discardEdit, _refreshAfterBegin, _pendingMove, _checkRaised;
		private UltraGridRow _activeRow;
		private UltraGridCell _activeCell, _editCell;
		private string _editText;

		public UltraGrid()
		{
			ActiveColScrollRegion = new ColScrollRegion(this);
			_view = new DataGridView
			{
				Dock = DockStyle.Fill,
				AllowUserToAddRows = false,
				AllowUserToResizeRows = false,
				RowHeadersVisible = false,
				EditMode = DataGridViewEditMode.EditOnEnter,
				ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing,
				BackgroundColor = SystemColors.Window
			};
			_view.CellBeginEdit += View_CellBeginEdit;
			_view.EditingControlShowing += View_EditingControlShowing;
			_view.CurrentCellDirtyStateChanged += View_CurrentCellDirtyStateChanged;
			_view.CellValueChanged += View_CellValueChanged;
			_view.CellEndEdit += View_CellEndEdit;
			_view.CellEnter += View_CellEnter;
			_view.UserDeletingRow += View_UserDeletingRow;
			_view.ColumnHeaderMouseClick += View_ColumnHeaderMouseClick;
			// Mono raises no RowHeaderMouseClick: a click on a row selector makes its row the active row here.
			_view.MouseClick += (s, e) => { DataGridView.HitTestInfo hit = _view.HitTest(e.X, e.Y); if (hit.Type == DataGridViewHitTestType.RowHeader) ActiveRow = _view.Rows[hit.RowIndex].Tag as UltraGridRow; };
			_view.CellContentClick += View_CellContentClick;
			// Bad text in a cell is dropped; an exception from a handler of the grid's events goes on to the caller.
			_view.DataError += (s, e) => e.ThrowException = !(e.Exception is FormatException || e.Exception is ArgumentException || e.Exception is InvalidCastException);
			// Its own binding context: Mono creates one lazily on the first drop-down edit and then moves the current cell to the first row.
			_view.BindingContext = new BindingContext();
			Controls.Add(_view);
			OnViewCreated();
		}

		/// <summary>Raised while a cell is edited in the grid (each keystroke, pick or tick); the cell's Text is the editor's text, its Value the value before the edit.</summary>
		public event CellEventHandler CellChange;
		/// <summary>Raised when the button of a cell of a Button or EditButton column is clicked.</summary>
		public event CellEventHandler ClickCellButton;
		public event BeforeRowsDeletedEventHandler BeforeRowsDeleted;
		public event EventHandler AfterRowsDeleted;

		public ColScrollRegion ActiveColScrollRegion { get; }

		public UltraGridRow ActiveRow
		{
			get { return _activeRow != null && _activeRow.IsBound ? _activeRow : CurrentCell?.Row; }
			set
			{
				_activeRow = value;
				if (_activeCell != null && _activeCell.Row != value)
					_activeCell = null;
				_pendingMove = true;
				MoveCurrentCell();
			}
		}

		public UltraGridCell ActiveCell
		{
			get { return _activeCell != null && _activeCell.Row.IsBound ? _activeCell : null; }
			set
			{
				_activeCell = value;
				if (value != null)
					_activeRow = value.Row;
				_pendingMove = true;
				MoveCurrentCell();
			}
		}

		/// <summary>Commits the cell being edited to its bound row.</summary>
		public void UpdateData()
		{
			if (_view.IsCurrentCellInEditMode)
				_view.EndEdit();
		}

		protected override void OnBeforeRowsDeleted(BeforeRowsDeletedEventArgs e) => BeforeRowsDeleted?.Invoke(this, e);
		protected override void OnAfterRowsDeleted(EventArgs e) => AfterRowsDeleted?.Invoke(this, e);
		internal override string EditText(UltraGridCell cell) => cell == _editCell ? _editText : null;

		internal override void DiscardEdit(UltraGridCell cell)
		{
			if (cell != _editCell || !_view.IsCurrentCellInEditMode)
				return;
			_discardEdit = true;
			_editText = null;
			BeginInvoke((Action)(() =>
			{
				if (_view.IsCurrentCellInEditMode)
				{
					_view.CancelEdit();
					_view.EndEdit();
				}
				_discardEdit = false;
				RefreshView();
			}));
		}

		internal override void InvalidateView()
		{
			if (!IsHandleCreated || _refreshPosted)
				return;
			_refreshPosted = true;
			BeginInvoke((Action)RefreshView);
		}

		protected override void OnHandleCreated(EventArgs e)
		{
			base.OnHandleCreated(e);
			RefreshView();
		}

		private UltraGridCell CellAt(int rowIndex, int columnIndex)
		{
			if (rowIndex < 0 || columnIndex < 0 || rowIndex >= _view.Rows.Count || columnIndex >= _view.Columns.Count)
				return null;
			UltraGridRow row = _view.Rows[rowIndex].Tag as UltraGridRow;
			UltraGridColumn column = _view.Columns[columnIndex].Tag as UltraGridColumn;
			return row == null || column == null || !row.IsBound ? null : row.Cells[column];
		}

		private UltraGridCell CurrentCell => _view.CurrentCell == null ? null : CellAt(_view.CurrentCell.RowIndex, _view.CurrentCell.ColumnIndex);

		/// <summary>Rebuilds the DataGridView from band 0 (visible columns in VisiblePosition order, visible rows in grid order) or, when those are unchanged, refreshes its values and styles.</summary>
		private void RefreshView()
		{
			_refreshPosted = false;
			if (_building || !IsHandleCreated)
				return;
			// Mono may run posted calls while the DataGridView creates an editor: finish that first.
			if (_beginningEdit)
			{
				_refreshAfterBegin = true;
				return;
			}
			_building = true;
			try
			{
				UltraGridBand band = DisplayLayout.Bands[0];
				List<UltraGridColumn> columns = band.Columns.Where(c => !c.Hidden).OrderBy(c => c.Header.VisiblePosition).ToList();
				List<UltraGridRow> rows = Rows.Where(r => r.IsVisible).ToList();
				bool sameShape = columns.Count == _view.Columns.Count && rows.Count == _view.Rows.Count
					&& columns.Select((c, i) => _view.Columns[i].Tag == c && SameKind(_view.Columns[i], c)).All(x => x)
					&& rows.Select((r, i) => _view.Rows[i].Tag == r).All(x => x);
				if (!sameShape)
				{
					// The edit in progress reaches its bound row before the rows are built again.
					if (_view.IsCurrentCellInEditMode)
					{
						_building = false;
						_view.EndEdit();
						_building = true;
					}
					_view.Rows.Clear();
					_view.Columns.Clear();
					foreach (UltraGridColumn column in columns)
						_view.Columns.Add(CreateViewColumn(column));
					foreach (UltraGridRow row in rows)
						_view.Rows[_view.Rows.Add()].Tag = row;
				}
				// Row selectors show only when RowSelectors is True, so Default hides them here,
				// where Infragistics shows row selectors by default.
				_view.RowHeadersVisible = DisplayLayout.Override.RowSelectors == DefaultableBoolean.True;
				_view.ColumnHeadersVisible = band.ColHeadersVisible;
				if (columns.Count > 0)
					_view.ColumnHeadersHeight = Math.Max(4, columns.Max(c => c.Header.Height));
				for (int i = 0; i < columns.Count; i++)
				{
					DataGridViewColumn viewColumn = _view.Columns[i];
					viewColumn.HeaderText = columns[i].Header.Caption ?? columns[i].Key;
					bool fill = DisplayLayout.AutoFitStyle == AutoFitStyle.ResizeAllColumns || (DisplayLayout.AutoFitStyle == AutoFitStyle.ExtendLastColumn && i == columns.Count - 1);
					viewColumn.AutoSizeMode = fill ? DataGridViewAutoSizeColumnMode.Fill : DataGridViewAutoSizeColumnMode.NotSet;
					if (!fill && columns[i].Width > 0)
						viewColumn.Width = columns[i].Width;
				}
				for (int i = 0; i < rows.Count; i++)
					FillRow(_view.Rows[i], rows[i], columns);
			}
			finally
			{
				_building = false;
			}
			if (_pendingMove)
				MoveCurrentCell();
			else if (CurrentCell != null)
			{
				_activeCell = CurrentCell;
				_activeRow = _activeCell.Row;
			}
		}

		private void FillRow(DataGridViewRow viewRow, UltraGridRow row, List<UltraGridColumn> columns)
		{
			viewRow.Height = Math.Max(2, row.Height);
			Appearance appearance = row.HasAppearance ? row.Appearance : null;
			viewRow.DefaultCellStyle.BackColor = appearance?.BackColor ?? Color.Empty;
			viewRow.DefaultCellStyle.ForeColor = appearance?.ForeColor ?? Color.Empty;
			viewRow.DefaultCellStyle.Font = appearance != null && appearance.HasFont ? appearance.FontData.Apply(Font) : null;
			for (int j = 0; j < columns.Count; j++)
			{
				DataGridViewCell viewCell = viewRow.Cells[j];
				if (_view.IsCurrentCellInEditMode && _view.CurrentCell == viewCell)
					continue;
				UltraGridCell cell = row.Cells[columns[j]];
				Type kind = cell.Hidden ? typeof(DataGridViewTextBoxCell) : _view.Columns[j].CellTemplate.GetType();
				if (viewCell.GetType() != kind)
				{
					viewRow.Cells[j] = cell.Hidden ? new DataGridViewTextBoxCell() : (DataGridViewCell)_view.Columns[j].CellTemplate.Clone();
					viewCell = viewRow.Cells[j];
				}
				object value = cell.Hidden ? "" : columns[j].IsCheckBox ? (object)(cell.Value is bool b && b) : cell.Text;
				if (!Equals(viewCell.Value, value))
					viewCell.Value = value;
				viewCell.ErrorText = cell.Hidden || !(row.ListObject is System.Data.DataRowView view) || !view.Row.Table.Columns.Contains(columns[j].Key) ? "" : view.Row.GetColumnError(columns[j].Key);
				Activation activation = cell.ActivationResolved;
				viewCell.ReadOnly = cell.Hidden || activation != Activation.AllowEdit;
				Appearance cellAppearance = cell.HasAppearance ? cell.Appearance : null;
				viewCell.Style.ForeColor = activation == Activation.Disabled ? SystemColors.GrayText : cellAppearance?.ForeColor ?? Color.Empty;
				viewCell.Style.BackColor = cellAppearance?.BackColor ?? Color.Empty;
			}
		}

		private static DataGridViewColumn CreateViewColumn(UltraGridColumn column)
		{
			DataGridViewColumn viewColumn;
			if (column.IsCheckBox)
				viewColumn = new DataGridViewCheckBoxColumn();
			else if (column.IsButton)
				viewColumn = new DataGridViewButtonColumn();
			else if (column.ValueList != null)
			{
				DataGridViewComboBoxColumn comboColumn = new DataGridViewComboBoxColumn { CellTemplate = new ValueListCell(), DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing };
				comboColumn.Items.AddRange(column.ValueList.GetTexts());
				viewColumn = comboColumn;
			}
			else
				viewColumn = new DataGridViewTextBoxColumn();
			viewColumn.Name = column.Key;
			viewColumn.Tag = column;
			viewColumn.SortMode = DataGridViewColumnSortMode.Programmatic;
			return viewColumn;
		}

		private static bool SameKind(DataGridViewColumn viewColumn, UltraGridColumn column)
		{
			if (column.IsCheckBox)
				return viewColumn is DataGridViewCheckBoxColumn;
			if (column.IsButton)
				return viewColumn is DataGridViewButtonColumn;
			if (column.ValueList != null)
				return viewColumn is DataGridViewComboBoxColumn combo && combo.Items.Cast<object>().Select(o => o as string).SequenceEqual(column.ValueList.GetTexts());
			return viewColumn is DataGridViewTextBoxColumn;
		}

		private void MoveCurrentCell()
		{
			UltraGridRow row = ActiveRow;
			if (!IsHandleCreated || _building || row == null)
				return;
			for (int i = 0; i < _view.Rows.Count; i++)
			{
				if (_view.Rows[i].Tag != row)
					continue;
				int column = 0;
				for (int j = 0; j < _view.Columns.Count; j++)
					if (_activeCell != null && _view.Columns[j].Tag == _activeCell.Column)
						column = j;
				try
				{
					if (_view.Columns.Count > 0 && _view.CurrentCell != _view[column, i])
						_view.CurrentCell = _view[column, i];
					_pendingMove = false;
				}
				catch (InvalidOperationException) { }
				return;
			}
		}

		private void View_CellEnter(object sender, DataGridViewCellEventArgs e)
		{
			UltraGridCell cell = CellAt(e.RowIndex, e.ColumnIndex);
			if (_building || cell == null)
				return;
			_activeCell = cell;
			_activeRow = cell.Row;
		}

		private void View_CellContentClick(object sender, DataGridViewCellEventArgs e)
		{
			UltraGridCell cell = CellAt(e.RowIndex, e.ColumnIndex);
			if (cell != null && cell.Column.IsButton && !cell.Hidden)
				ClickCellButton?.Invoke(this, new CellEventArgs(cell));
		}

		private void View_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
		{
			UltraGridCell cell = CellAt(e.RowIndex, e.ColumnIndex);
			if (cell == null || cell.Hidden || cell.ActivationResolved != Activation.AllowEdit)
			{
				e.Cancel = true;
				return;
			}
			_beginningEdit = !cell.Column.IsCheckBox;
			_discardEdit = false;
			_editCell = cell;
			_editText = null;
		}

		private void View_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
		{
			_beginningEdit = false;
			if (_refreshAfterBegin)
			{
				_refreshAfterBegin = false;
				InvalidateView();
			}
			if (e.Control is ComboBox comboBox)
				comboBox.DropDownStyle = _editCell != null && _editCell.Column.Style == ColumnStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown;
			if (_hookedEditors.Add(e.Control))
			{
				e.Control.TextChanged += Editor_TextChanged;
				if (e.Control is ComboBox combo)
					combo.SelectedIndexChanged += Editor_TextChanged;
			}
		}

		private void Editor_TextChanged(object sender, EventArgs e)
		{
			if (_building || _beginningEdit || _editCell == null || !_view.IsCurrentCellInEditMode || sender != _view.EditingControl)
				return;
			string text = ((Control)sender).Text;
			if (text == _editText || (_editText == null && text == _editCell.Text))
				return;
			_editText = text;
			CellChange?.Invoke(this, new CellEventArgs(_editCell));
		}

		private void View_CurrentCellDirtyStateChanged(object sender, EventArgs e)
		{
			if (_building || !_view.IsCurrentCellDirty || !(_view.CurrentCell is DataGridViewCheckBoxCell checkCell))
				return;
			UltraGridCell cell = CurrentCell;
			if (cell == null)
				return;
			_editCell = cell;
			_editText = Convert.ToString(checkCell.EditedFormattedValue, CultureInfo.InvariantCulture);
			CellChange?.Invoke(this, new CellEventArgs(cell));
			_checkRaised = true;
			if (!_discardEdit && CurrentCell == cell)
				_view.CommitEdit(DataGridViewDataErrorContexts.Commit);
			_checkRaised = false;
		}

		private void View_CellValueChanged(object sender, DataGridViewCellEventArgs e)
		{
			if (_building)
				return;
			UltraGridCell cell = CellAt(e.RowIndex, e.ColumnIndex);
			// Where the DataGridView commits a tick without reporting it dirty first (Mono), CellChange is raised here.
			if (cell != null && cell.Column.IsCheckBox && !_checkRaised && !_discardEdit)
			{
				_editCell = cell;
				_editText = Convert.ToString(_view[e.ColumnIndex, e.RowIndex].Value is bool b && b, CultureInfo.InvariantCulture);
				CellChange?.Invoke(this, new CellEventArgs(cell));
			}
			_editText = null;
			if (cell == null || _discardEdit || !cell.Row.IsBound)
				return;
			object value;
			// Text that does not parse leaves the bound value as it was, with no message and no
			// CellDataError event, where Infragistics raises CellDataError and by default shows a
			// message.
			if (Parse(cell, _view[e.ColumnIndex, e.RowIndex].Value, out value) && !ValueList.SameValue(value, cell.Value))
			{
				try
				{
					cell.Column.SetValue(cell.Row.ListObject, value);
					OnCellUpdated(cell);
				}
				catch (Exception ex) when (ex is ArgumentException || ex is FormatException || ex is InvalidCastException || ex is System.Data.DataException)
				{
				}
			}
			InvalidateView();
		}

		/// <summary>Turns the text (or tick) the user left in a cell into the value for the bound row.</summary>
		private static bool Parse(UltraGridCell cell, object viewValue, out object value)
		{
			value = DBNull.Value;
			UltraGridColumn column = cell.Column;
			if (column.IsCheckBox)
			{
				value = viewValue is bool b ? b : viewValue is CheckState s ? s == CheckState.Checked : (object)false;
				return true;
			}
			string text = Convert.ToString(viewValue, CultureInfo.CurrentCulture) ?? "";
			if (column.ValueList != null)
			{
				int index = -1;
				object listValue = column.ValueList.GetValue(text, ref index);
				if (index >= 0)
				{
					value = listValue ?? DBNull.Value;
					return true;
				}
				if (column.Style == ColumnStyle.DropDownList || column.Style == ColumnStyle.DropDownValidate)
					return false;
			}
			if (text.Length == 0)
				return true;
			Type type = Nullable.GetUnderlyingType(column.DataType) ?? column.DataType;
			if (type == typeof(string) || type == typeof(object))
			{
				value = text;
				return true;
			}
			try
			{
				value = TypeDescriptor.GetConverter(type).ConvertFromString(null, CultureInfo.CurrentCulture, text);
				return true;
			}
			catch (Exception)
			{
				return false;
			}
		}

		private void View_CellEndEdit(object sender, DataGridViewCellEventArgs e)
		{
			_editCell = null;
			_editText = null;
			_beginningEdit = false;
			if (_refreshAfterBegin)
			{
				_refreshAfterBegin = false;
				InvalidateView();
			}
		}

		private void View_UserDeletingRow(object sender, DataGridViewRowCancelEventArgs e)
		{
			e.Cancel = true;
			if (e.Row.Tag is UltraGridRow row && row.IsBound && !_pendingDeletes.Contains(row))
			{
				_pendingDeletes.Add(row);
				if (_pendingDeletes.Count == 1)
					BeginInvoke((Action)(() =>
					{
						UltraGridRow[] rows = _pendingDeletes.Where(r => r.IsBound).ToArray();
						_pendingDeletes.Clear();
						if (rows.Length > 0)
							DeleteRows(rows, true);
					}));
			}
		}

		private void View_ColumnHeaderMouseClick(object sender, DataGridViewCellMouseEventArgs e)
		{
			UltraGridColumn column = _view.Columns[e.ColumnIndex].Tag as UltraGridColumn;
			HeaderClickAction action = DisplayLayout.Override.HeaderClickAction;
			// ExternalSortSingle and ExternalSortMulti leave the sort indicator as it is here,
			// where Infragistics toggles the indicator and leaves the sorting of the rows to the
			// application.
			if (column == null || action == HeaderClickAction.Select || action == HeaderClickAction.ExternalSortSingle || action == HeaderClickAction.ExternalSortMulti)
				return;
			if (action != HeaderClickAction.SortMulti || (ModifierKeys & Keys.Control) == 0)
				foreach (UltraGridColumn other in column.Band.SortedColumns.ToList())
					if (other != column)
						other.SortIndicator = SortIndicator.None;
			column.SortIndicator = column.SortIndicator == SortIndicator.Ascending ? SortIndicator.Descending : SortIndicator.Ascending;
		}

		internal int ScrollPosition
		{
			get { return _view.HorizontalScrollingOffset; }
			set
			{
				try
				{
					_view.HorizontalScrollingOffset = value;
				}
				catch (ArgumentOutOfRangeException) { }
			}
		}

		partial void OnViewCreated();
		partial void OnCellUpdated(UltraGridCell cell);

		/// <summary>A drop-down cell that shows any text, also one its list lacks (e.g. a prompt such as "Please select").</summary>
		private partial class ValueListCell : DataGridViewComboBoxCell
		{
			protected override object GetFormattedValue(object value, int rowIndex, ref DataGridViewCellStyle cellStyle, TypeConverter valueTypeConverter, TypeConverter formattedValueTypeConverter, DataGridViewDataErrorContexts context)
				=> value == null || value is DBNull ? "" : value.ToString();

			public override object ParseFormattedValue(object formattedValue, DataGridViewCellStyle cellStyle, TypeConverter formattedValueTypeConverter, TypeConverter valueTypeConverter)
				=> formattedValue?.ToString() ?? "";
		}
	}

	public partial class ColScrollRegion
	{
		private readonly UltraGrid _grid;
		internal ColScrollRegion(UltraGrid grid) { _grid = grid; }

		public int Position
		{
			get { return _grid.ScrollPosition; }
			set { _grid.ScrollPosition = value; }
		}
	}
}
