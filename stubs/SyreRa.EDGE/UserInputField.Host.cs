// Stand-in for the host's touch input fields (SyreRa.EDGE.IUserInputField, UserInputField): a control the user enters
// a value in, found by its control and focused on a touch click.
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace SyreRa.EDGE
{
	public delegate void UserInputFocusEventHandler(object sender, IUserInputField field);

	public partial interface IUserInputField
	{
		Control Control { get; }

		void RaiseEvent_UserInputFocus(object sender, IUserInputField field);
	}

	public partial class UserInputField : IUserInputField
	{
		public UserInputField(Control control, string name)
		{
			Control = control;
			Name = name;
		}

		public event UserInputFocusEventHandler UserInputFocus;

		public Control Control { get; }

		public string Name { get; }

		public void RaiseEvent_UserInputFocus(object sender, IUserInputField field)
		{
			Control.Focus();
			UserInputFocus?.Invoke(sender, field);
		}

		public static IUserInputField GetUserInputFieldFor(List<IUserInputField> fields, object control)
		{
			return fields?.FirstOrDefault(f => f.Control == control);
		}

		public static void CreateUserInputFields(List<IUserInputField> fields, Control control, string name)
		{
			fields.Add(new UserInputField(control, name));
		}
	}
}
