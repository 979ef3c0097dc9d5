/*
 * Holds a bar item's name, index, visibility and type name as a plain serializable record, filled
 * either through the full constructor or through the read-write properties.
 */
using System;

namespace DorteRix.Controls.Bars
{
	/// <summary>
	/// Marked serializable, so the four private fields themselves are what gets written and read
	/// back.
	/// </summary>
	[Serializable]
	public class BarItemResetState
	{
		#region Private Fields (4) 

		private string pName;
		private int pIndex;
		private bool pVisible;
		private string pTypeName;
        
		#endregion Private Fields 
  
		#region Constructors (3) 

		public BarItemResetState()
		{
		}

		/// <summary>
		/// Forwards an empty string as the type name, so items built this way carry "" rather than
		/// null in TypeName.
		/// </summary>
		public BarItemResetState(string name, 
			int index, 
			bool visible) :
			this(name,index,visible,"")
		{
		}

		public BarItemResetState(string name, 
			int index, 
			bool visible,
			string typeName) 
		{
			pName = name;
			pIndex = index;
			pVisible = visible;
			pTypeName = typeName;
		}
        
		#endregion Constructors 

		#region Public Properties (4) 

		public string Name
		{
			get {return pName;}
			set {pName = value;}
		}

		public int Index
		{
			get {return pIndex;}
			set {pIndex = value;}
		}

		public bool Visible
		{
			get {return pVisible;}
			set {pVisible = value;}
		}

		public string TypeName
		{
			get {return pTypeName;}
			set {pTypeName = value;}
		}

		#endregion Public Properties 
	}
}
