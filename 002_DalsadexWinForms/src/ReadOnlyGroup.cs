/*
 * A designer extender that gives any control an IsInGroup property and switches every member
 * between normal and read-only looks together. Each member gets a ControlInfo that, outside design
 * mode, listens to the group's ReadOnlyChanged event and to the control's VisibleChanged event.
 * Setting ReadOnly to true saves each visible member's colors, applies ReadOnlyBackColor and
 * ReadOnlyForeColor, and disables its window. Setting it to false puts the saved colors back and
 * enables the window again. Hidden members are skipped and catch up when they become visible.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;
using System.Runtime.InteropServices;

namespace Dalsadex.WinForms
{
	/// <summary>
	/// Component manager for change color in write-read state for a group of Winforms <see cref="T:Control"/>.
	/// </summary>
	[ProvideProperty("IsInGroup",typeof(Control))]
	[ToolboxBitmap(typeof(ReadOnlyGroup),"ReadOnlyGroup.bmp")]
	public class ReadOnlyGroup : System.ComponentModel.Component,IExtenderProvider
	{
		#region Publics
		/// <summary>
		/// The ReadOnly setter raises this only when the value really changes.
		/// </summary>
		public event EventHandler ReadOnlyChanged;
		protected virtual void OnReadOnlyChanged(EventArgs e)
		{
			if (ReadOnlyChanged!=null)
				ReadOnlyChanged(this,e);

		}
		/// <summary>
		///  Returns control data from collection
		/// </summary>
		/// <param name="Ctrl">Control</param>
		/// <returns>control data</returns>
		private ControlInfo GetControlInfo(object Ctrl)
		{
			// A null result means the control is not in the group; SetIsInGroup and GetIsInGroup
			// both use this as the membership test.
			ControlInfo C = null;
			if(_controlInfos.ContainsKey(Ctrl))
				C = _controlInfos[Ctrl] as ControlInfo;
			return C;
		}
		#endregion
		#region Privates
		/// <summary>
		/// Maps each member control to its ControlInfo, with at most one entry per control.
		/// </summary>
		private Hashtable _controlInfos=new Hashtable();
		private bool _readOnly=false;
		private Color _readOnlyBackColor = System.Drawing.SystemColors.Control;
		private Color _readOnlyForeColor = System.Drawing.SystemColors.ControlText;
		private System.ComponentModel.Container components = null;
		#endregion
		#region Constructors
		/// <summary>
		/// Adding the component to the designer's container ties its lifetime to that container.
		/// </summary>
		public ReadOnlyGroup(System.ComponentModel.IContainer container)
		{
			///
			/// Necesario para admitir el Diseñador de Windows.Forms
			///
			container.Add(this);
			InitializeComponent();
		}
		public ReadOnlyGroup()
		{
			InitializeComponent();
		}
		#endregion
		#region Inner Class ControlInfo
		private class ControlInfo
		{
			/// <summary>
			/// GWL_STYLE selects the window style word, and WS_DISABLED is the bit in it that
			/// disables input to the window.
			/// </summary>
			private const int GWL_STYLE = -16;
			private const int GWL_EXSTYLE = -20;
			private const int WS_DISABLED = 0x08000000;
			private ReadOnlyGroup _rog;
			private Control _ctrl;
			private Color _oldBackColor;
			private Color _oldForeColor;
			private bool _isReadOnly;
			[DllImport("user32.dll", CharSet = CharSet.Auto, SetLastError = true)]
			static extern int GetWindowLong(HandleRef hWnd, int idx);
			[DllImport("user32.dll", CharSet = CharSet.Auto, SetLastError = true)]
			static extern int SetWindowLong(HandleRef hWnd, int idx, int val);
			[DllImport("user32.dll", CharSet = CharSet.Auto, SetLastError = true)]
			static extern bool EnableWindow(HandleRef hWnd, bool enable);
			/// <summary>
			/// Acts on the wrapped control's handle. Disabling ORs WS_DISABLED into the style, and
			/// enabling goes through EnableWindow. Reading Handle creates the window if it does not
			/// exist yet.
			/// </summary>
			private void EnableControl(Control ctrl,Boolean enable)
			{
				HandleRef hwnd=new HandleRef(_ctrl,_ctrl.Handle);
				int style=GetWindowLong(hwnd,GWL_STYLE);
				if (enable)
					EnableWindow(hwnd,enable);
				else
					SetWindowLong(hwnd, GWL_STYLE, style | WS_DISABLED);
			}
			/// <summary>
			/// Constructor
			/// </summary>
			internal ControlInfo(ReadOnlyGroup rog, Control ctrl)
			{
				if(rog == null)
					throw new ArgumentNullException("rog", "ReadOnlyGroup component is required.");
				if(ctrl == null)
					throw new ArgumentNullException("ctrl", "Control is required.");

				// Referencias
				_rog = rog;
				_ctrl = ctrl;
				// These saved colors are only a starting point; ReadOnlyOn saves them again each
				// time it applies the read-only colors.
				_oldBackColor = _ctrl.BackColor;
				_oldForeColor = _ctrl.ForeColor;
				_isReadOnly=false;
				if (!_rog.DesignMode)
				{
					// A VisibleChanged subscription is needed because read-only state is applied
					// only to visible controls, so a control shown later still picks up the
					// current state.
					_ctrl.VisibleChanged+=new EventHandler(ReadOnlyChanged_Handler);
					this._rog.ReadOnlyChanged+=new EventHandler(ReadOnlyChanged_Handler);
				}
			}

			private void ReadOnlyOn()
			{
				if (!_rog.DesignMode && this._ctrl.Visible)
				{
					// If the control is already read-only, its colors are restored first.
					// Otherwise the read-only colors would be saved as the "old" ones and could
					// never be undone.
					if (_isReadOnly)
						ReadOnlyOff();
					_isReadOnly=true;
					_oldBackColor = this._ctrl.BackColor;
					_oldForeColor = this._ctrl.ForeColor;

					_ctrl.BackColor = this._rog.ReadOnlyBackColor;
					_ctrl.ForeColor = this._rog.ReadOnlyForeColor;
					EnableControl(this._ctrl,false);
				}
			}
			private void ReadOnlyOff()
			{
				if (!_rog.DesignMode)
				{
					_isReadOnly=false;
					// A color is put back only if it still equals the read-only color. For
					// example, a control recolored to red while the group was read-only keeps red.
					if (this._ctrl.ForeColor.Equals(this._rog.ReadOnlyForeColor))
						if (!this._ctrl.ForeColor.Equals(this._oldForeColor))
							this._ctrl.ForeColor = this._oldForeColor;
					if (this._ctrl.BackColor.Equals(this._rog.ReadOnlyBackColor))
						if (!this._ctrl.BackColor.Equals(this._oldBackColor))
							this._ctrl.BackColor = this._oldBackColor;
					EnableControl(this._ctrl, true);
				}
			}
			/// <summary>
			/// While the control is hidden, nothing changes.
			/// </summary>
			private void ReadOnlyChanged_Handler(object sender, EventArgs e)
			{
				if (!_rog.DesignMode)
					if (this._ctrl.Visible)
						if (this._rog.ReadOnly)
							ReadOnlyOn();
						else
							ReadOnlyOff();
			}
			/// <summary>
			/// Passing new delegate instances still unsubscribes, because delegates with the same
			/// target and method compare equal.
			/// </summary>
			internal void Detach()
			{
				_ctrl.VisibleChanged-=new EventHandler(ReadOnlyChanged_Handler);
				this._rog.ReadOnlyChanged-=new EventHandler(ReadOnlyChanged_Handler);
			}
		}
		#endregion
		#region Component Designer generated code
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#region Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
		}
		#endregion
		#endregion
		#region IExtenderProvider Members
		/// <summary>
		/// True to this control can extends supply by provider.
		/// </summary>
		public bool CanExtend(object extendee)
		{
			return extendee is Control;
		}
		#endregion
		#region SetIsInGroup
		/// <summary>
		/// Add or remove control ctrl from this ReadOnlyGroup.
		/// </summary>
		/// <param name="ctrl">Control to add.</param>
		/// <param name="bValue">True to add or False to remove.</param>
		public void SetIsInGroup(object ctrl, bool bValue)
		{
			// A null argument is ignored. The CanExtend check runs only in design mode; at runtime
			// a non-Control becomes null and the ControlInfo constructor throws.
			if(ctrl != null)
			{
				if(this.DesignMode && !CanExtend(ctrl))
					throw new InvalidOperationException(ctrl.GetType().ToString() + " is not supported.");
				ControlInfo Info = GetControlInfo(ctrl);
				if(bValue)
				{
					// Removing an existing entry first keeps Hashtable.Add from throwing on a
					// duplicate key, and the new ControlInfo saves the control's current colors.
					if(Info != null)
						_controlInfos.Remove(ctrl);
					_controlInfos.Add(ctrl, new ControlInfo(this, ctrl as Control));
				}
				else
					if(Info != null)
					{
						Info.Detach();
						_controlInfos.Remove(ctrl);
					}
			}
		}
		#endregion
		#region GetIsInGroup
		/// <summary>
		/// Return True if contais control with this provider ctrl.
		/// </summary>
		/// <param name="ctrl">Control to search.</param>
		/// <returns>True if containt.</returns>
		[DefaultValue(false)]
		[Category("ReadOnlyProvider")]
		[Description("Add or remove control from this ReadOnly Group.")]
		public bool GetIsInGroup(object ctrl)
		{
			return(GetControlInfo(ctrl as Control)!=null);
		}
		#endregion
		#region ReadOnlyBackColor
		[Category("Appearance")]
		[Description("Get or Set BackColor of this group controls in ReadOnly state.")]
		public Color ReadOnlyBackColor
		{
			// These colors are read each time a member turns read-only, so a change takes effect
			// on the next switch.
			get { return _readOnlyBackColor; }
			set { _readOnlyBackColor = value; }
		}
		[Description("Get or Set ForeColor of this group controls in ReadOnly state.")]
		[Category("Appearance")]
		public Color ReadOnlyForeColor
		{
			get { return _readOnlyForeColor; }
			set { _readOnlyForeColor = value; }
		}
		[Browsable(false)]
		[DefaultValue(false)]
		public bool ReadOnly
		{
			get{return this._readOnly;}
			set{
				// Comparing with the previous value means that setting the same state twice
				// neither raises the event nor restyles the controls.
				bool wasReadOnly=this._readOnly;
				this._readOnly=value;
				if (wasReadOnly!=value)
					OnReadOnlyChanged(EventArgs.Empty);
			}
		}
		#endregion
	}
}
