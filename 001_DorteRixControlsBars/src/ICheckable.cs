/*
 * Declares checked state, check on click and membership in a string check group.
 */
namespace DorteRix.Controls.Bars {
	internal interface ICheckable {
		bool Checked { get; set; }
		bool CheckOnClick { get; set; }
		bool EnableGroupUncheck { get; set; }
		string CheckGroupIdentifier { get; set; }
	}
}
