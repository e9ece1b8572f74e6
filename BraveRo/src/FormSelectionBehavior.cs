/*
 * Places a Windows Forms control, given through the bindable Component property, inside the
 * WindowsFormsHost this behavior is attached to. The child is set once both host and control
 * exist, whether the behavior attaches first or Component is set first. Detaching empties the
 * host.
 */
using System.Windows;
using System.Windows.Forms;
using System.Windows.Forms.Integration;
using System.Windows.Interactivity;

namespace BraveRo
{
	public class FormSelectionBehavior : Behavior<WindowsFormsHost>
	{
		
		public Control Component
		{
			get { return (Control)GetValue(ComponentProperty); }
			set { SetValue(ComponentProperty, value); }
		}

		public static readonly DependencyProperty ComponentProperty =
			DependencyProperty.Register("Component", typeof(Control), typeof(FormSelectionBehavior), new UIPropertyMetadata(null, ComponentChanged));

		private static void ComponentChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
		{
			FormSelectionBehavior fsb = (FormSelectionBehavior)d;
			AttachChild(fsb);
		}

		private static void AttachChild(FormSelectionBehavior fsb)
		{
			// Before attachment this does nothing, and OnAttached retries. Setting Component to
			// null leaves the old child in place.
			if(fsb.AssociatedObject != null && fsb.Component != null)
			{
				fsb.AssociatedObject.Child = fsb.Component;
			}
		}

		protected override void OnAttached()
		{
			AttachChild(this);
			base.OnAttached();
		}
		protected override void OnDetaching()
		{
			AssociatedObject.Child = null;
			base.OnDetaching();
		}
	}
}
