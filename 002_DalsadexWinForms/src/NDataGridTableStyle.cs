using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing.Design;

namespace Dalsadex.WinForms
{
	/// <summary>
	/// Inherits <see cref="DataGridTableStyle"/> with a custom editor for its column styles.
	/// </summary>
	public class NDataGridTableStyle : DataGridTableStyle
	{
		#region protected method CreateGridColumn
		/// <summary>
		/// Create a new <see cref="DataGridColumnStyle"/> for the property
		/// </summary>
		/// <param name="prop">See <see cref="PropertyDescriptor"/></param>
		/// <param name="isDefault">Is default column style</param>
		/// <returns>Column style created with this instance</returns>
		protected override DataGridColumnStyle CreateGridColumn(PropertyDescriptor prop, bool isDefault)
		{
			// No override behavior; column creation is left to the base class.
			return base.CreateGridColumn (prop, isDefault);
		}
		#endregion
		/// <summary>
		/// The property is redeclared only to attach the collection editor that offers the extended
		/// column types.
		/// </summary>
		[ Editor(typeof(NDataGridColumnStylesCollection), typeof(UITypeEditor))]
		public new GridColumnStylesCollection GridColumnStyles 
		{
			get{return base.GridColumnStyles;}
		}
	}
}
