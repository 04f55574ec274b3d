using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace Dalsadex.WinForms
{
	/// <summary>
	/// Converts <see cref="T:DateTimePicker"/> between Value (Datetime type) and BindingValue (String type).
	/// </summary>
	[DefaultProperty("BindingValue")]
	[DefaultEvent("BindingValueChanged")]
	[ToolboxBitmap(typeof(System.Windows.Forms.DateTimePicker))]
	public class NDateTimePicker : DateTimePicker
	{
		#region Publics
		/// <summary>
		/// Container ContextMenu with min value a today value.
		/// </summary>
		private ContextMenu contextMenu1;
		/// <summary>
		/// Item for set this control with DateTime minvalue
		/// </summary>
		private MenuItem menuItem1;
		/// <summary>
		/// Item for set this control with today
		/// </summary>
		private MenuItem menuItem2;
		/// <summary>
		/// Value before change.
		/// </summary>
		private DateTime _oldValue=DateTime.MinValue;
		/// <summary>
		/// Default constructor for NDateTimePicker using new context menu.
		/// </summary>
		public NDateTimePicker()
		{
			this.contextMenu1=new ContextMenu();
			this.menuItem1=new MenuItem();
			this.menuItem2=new MenuItem();
			this.menuItem1.Text="MinValue";
			this.menuItem1.Click+= new EventHandler(this.menuItem1_Click);
			this.menuItem2.Text="Today";
			this.menuItem2.Click+= new EventHandler(this.menuItem2_Click);
			this.contextMenu1.MenuItems.Add(this.menuItem1);
			this.contextMenu1.MenuItems.Add(this.menuItem2);
			this.ContextMenu=this.contextMenu1;
		}
		/// <summary>
		/// True to throw exception when cannot convert text to DateTime.
		/// </summary>
		private bool _inputErrorThrowsException=false;
		[DefaultValue(false)]
		[Category("Behavior")]
		[Description("True to throw exception when cannot convert text to DateTime.")]
		public bool InputErrorThrowsException 
		{
			get{return _inputErrorThrowsException;}
			set{_inputErrorThrowsException=value;}
		}
		private bool _minValueIsDBNull=true;
		[Category("Behavior")]
		[Description("Min Date result in DBNull for BindingValue.")]
		[DefaultValue(true)]
		public bool MinValueIsDBNull 
		{
			get{return _minValueIsDBNull;}
			set{_minValueIsDBNull=value;}
		}
		[Bindable(true)]
		public virtual object BindingValue
		{
			get
			{
				// When MinValueIsDBNull is set, MinDate means no date and binds as DBNull;
				// otherwise the display text is bound.
				if (_minValueIsDBNull)
					if (this.Value.Equals(this.MinDate))
						return DBNull.Value;
				return this.Text;
			}
			set
			{
				// Null or empty input maps to MinDate, which reads back as DBNull.
				if ((value==null) || (value.ToString().Length==0))
					this.Value=this.MinDate;
				else
				{
					try
					{
						DateTime previousValue=_oldValue;
						DateTime newValue=previousValue;
						if ((typeof(DateTime))==(value.GetType()))
							newValue=(DateTime)value;
						else
							newValue=DateTime.Parse(value.ToString());
						// The value is compared with the last bound value, so setting the same
						// date twice raises BindingValueChanged only once.
						if (!previousValue.Equals(newValue))
						{
							_oldValue=newValue;
							if (!this.Value.Equals(newValue))
								this.Value=newValue;
							OnBindingValueChanged(EventArgs.Empty);
						}
					}
					catch (Exception e)
					{
						// Unparsable input is dropped silently unless InputErrorThrowsException is
						// set.
						if (this.InputErrorThrowsException)
							throw new ArgumentException("Error converting Text '"+value+"' to DateTime.","Text",e);
					}
				}
			}
		}
		public event EventHandler BindingValueChanged;
		protected virtual void OnBindingValueChanged(EventArgs e)
		{
			if (BindingValueChanged!=null)
				BindingValueChanged(this,e);
		}
		protected override void OnValueChanged(EventArgs eventargs)
		{
			// Routing through BindingValue raises BindingValueChanged before the ValueChanged
			// handlers run.
			this.BindingValue=this.Value;
			base.OnValueChanged (eventargs);
		}
		#endregion
		#region Private
		private void menuItem1_Click(object sender, EventArgs e)
		{
			this.Value=this.MinDate;
		}
		private void menuItem2_Click(object sender, EventArgs e)
		{
			this.Value=DateTime.Today;
		}
		#endregion
	}
}
