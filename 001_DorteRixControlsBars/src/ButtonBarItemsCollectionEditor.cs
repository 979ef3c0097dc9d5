/*
 * Collection editor for a button bar's items, built on the shared bar item editor for
 * BarItemCollection<ButtonBarItem>. It offers exactly two kinds of new entry: ButtonBarButton and
 * ButtonBarSeparator.
 */
namespace DorteRix.Controls.Bars
{
    using System;

    //
    // BUTTON BAR ITEMS COLLECTION EDITOR CLASS
    //
    internal class ButtonBarItemsCollectionEditor : BarItemCollectionEditor
    {
        //
        // CONSTRUCTOR
        //
        #region Constructor
        public ButtonBarItemsCollectionEditor() : base(typeof(BarItemCollection<ButtonBarItem>))
        { }
        #endregion

        #region Instance Methods
        //
        // INSTANCE METHODS
        //
        #region CreateNewItemTypes()
        //
        // METHOD: CreateNewItemTypes()
        //
        protected override Type[] CreateNewItemTypes()
        {
            return new Type[2] {typeof(ButtonBarButton), typeof(ButtonBarSeparator)};
        }
        #endregion
        #endregion
    }
}
