using System;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Drawing.Design;

namespace Dalsadex.WinForms
{
	/// <summary>
	/// Proporciona un editor de colecciones para las colecciones de objetos <see cref="T:DataGridColumnStyle"/>.
	/// </summary>
	public class NDataGridColumnStylesCollection : CollectionEditor
	{
		public NDataGridColumnStylesCollection(Type type) : base(type)
		{
		}
		/// <summary>
		/// These are the column kinds the designer offers when a column is added.
		/// </summary>
		protected override Type[] CreateNewItemTypes()
		{
			Type[] ret=new Type[3];
			ret[0]=typeof(DataGridTextBoxColumnEx);
			ret[1]=typeof(DataGridCheckBoxColumn);
			ret[2]=typeof(DataGridComboBoxColumn);
			return ret;
		}	}
}
