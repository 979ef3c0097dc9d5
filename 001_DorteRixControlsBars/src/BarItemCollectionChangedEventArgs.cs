/*
 * Immutable notice of how a bar item collection changed, holding the kind of change and an
 * optional property name; the one-argument constructor passes on to the two-argument one with an
 * empty property name.
 */
namespace DorteRix.Controls.Bars
{
    internal class BarItemCollectionChangedEventArgs
    {
        internal enum TypeOfChange
        {
            Add,
            Modify,
            Delete,
            Cleared
        }

        private TypeOfChange pChange;
        /// <summary>
        /// Set only by the constructor and is an empty string when the single-argument constructor
        /// is used.
        /// </summary>
        private string pProperty;

        public TypeOfChange Change
        {
            get { return pChange; }
        }

        public string Property
        {
            get { return pProperty; }
        }

        public BarItemCollectionChangedEventArgs(TypeOfChange change)
            :
            this(change, "")
        {
        }

        public BarItemCollectionChangedEventArgs(TypeOfChange change, string property)
        {
            pChange = change;
            pProperty = property;
        }
    }
}
