using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;

namespace DorteRix.Controls.Bars
{
   /// <summary>
   /// Base of every item hosted by a Bar. It holds the owning bar, the order key, the visible and
   /// enabled states and the drawn parts that the bar's layout produces for the item.
   /// </summary>
   /// <remarks>
   /// The base Parent setter only stores the bar. The derived items keep the bar's Items in step
   /// with Parent themselves, so an item is never added twice.
   /// </remarks>
   public class BarItem : Component, INotifyPropertyChanged
   {
      #region Fields

      private Bar pParent;
      private string pName = "";
      private int pIndex;
      private bool pVisible = true;
      private bool pEnabled = true;
      private object pTag;
      private bool pIsHot;

      // Set by PrepareForPaste: the next Parent assignment, made by the paste deserialiser, is
      // skipped once by the Parent setters of the derived items.
      protected internal bool pPasteParent;

      // Drawn parts built by the bar's layout; [0] is the main part.
      private IGraphicsItem[] pGraphicsItems = new IGraphicsItem[0];

      private PropertyChangedEventHandler pPropertyChanged;
      private EventHandler pClick;
      private EventHandler pHot;
      private EventHandler pCold;

      #endregion

      #region Properties

      /// <summary>
      /// The bar that owns the item.
      /// </summary>
      [Browsable(false)]
      public virtual Bar Parent
      {
         get { return pParent; }
         set { pParent = value; }
      }

      /// <summary>
      /// The name of the item; unique on its bar and kept equal to the designer's name.
      /// </summary>
      [Browsable(false)]
      [DefaultValue("")]
      public string Name
      {
         get { return pName; }
         set
         {
            pName = value;
            RaisePropertyChanged("Name");
         }
      }

      /// <summary>
      /// In the designer the item takes the component's name when it is sited; later renames are
      /// passed on by the item's designer.
      /// </summary>
      public override ISite Site
      {
         get { return base.Site; }
         set
         {
            base.Site = value;
            if (value != null && value.Name != null)
            {
               pName = value.Name;
            }
         }
      }

      /// <summary>
      /// The position of the item on its bar. The bar sorts its items on this value before layout.
      /// </summary>
      [Browsable(false)]
      public int Index
      {
         get { return pIndex; }
         set
         {
            pIndex = value;
            RaisePropertyChanged("Index");
         }
      }

      [Category("Behavior")]
      [Description("Specifies if the item is displayed on the bar.")]
      [DefaultValue(true)]
      [Browsable(true)]
      public bool Visible
      {
         get { return pVisible; }
         set
         {
            pVisible = value;
            // The bar is told first, so it can move the selection off a hidden item before the
            // relayout that follows the change notification.
            if (Parent != null)
            {
               Parent.OnItemVisible(this);
            }
            RaisePropertyChanged("Visible");
         }
      }

      [Category("Behavior")]
      [Description("Specifies if the item responds to the user.")]
      [DefaultValue(true)]
      [Browsable(true)]
      public bool Enabled
      {
         get { return pEnabled; }
         set
         {
            pEnabled = value;
            if (Parent != null)
            {
               Parent.OnItemEnabled(this);
            }
            RaisePropertyChanged("Enabled");
         }
      }

      /// <summary>
      /// User data attached to the item. It has no default, so the designer always writes it.
      /// </summary>
      [Category("Data")]
      [Description("User-defined data associated with the item.")]
      [Browsable(true)]
      [TypeConverter(typeof(StringConverter))]
      public object Tag
      {
         get { return pTag; }
         set { pTag = value; }
      }

      /// <summary>
      /// True while the cursor is over one of the item's parts.
      /// </summary>
      internal bool IsHot
      {
         get { return pIsHot; }
         set { pIsHot = value; }
      }

      /// <summary>
      /// True if the item is selected in the designer; always false at run time.
      /// </summary>
      internal bool DesignTimeSelected
      {
         get
         {
            ISelectionService selectionService = (ISelectionService)GetService(typeof(ISelectionService));
            return selectionService != null && selectionService.GetComponentSelected(this);
         }
      }

      /// <summary>
      /// The parts drawn for the item by the last layout; empty while the item is not shown.
      /// </summary>
      internal IGraphicsItem[] GraphicsItems
      {
         get { return pGraphicsItems; }
      }

      /// <summary>
      /// The union of the bounds of all the item's parts, or Empty if it has none.
      /// </summary>
      internal Rectangle GraphicsItemsBounds
      {
         get
         {
            Rectangle bounds = Rectangle.Empty;
            foreach (IGraphicsItem graphicsItem in pGraphicsItems)
            {
               bounds = LayoutUtility.Union(bounds, graphicsItem.Bounds);
            }
            return bounds;
         }
      }

      #endregion

      #region Events

      /// <summary>
      /// Occurs when a property of the item is set.
      /// </summary>
      public event PropertyChangedEventHandler PropertyChanged
      {
         add { pPropertyChanged += value; }
         remove { pPropertyChanged -= value; }
      }

      [Description("Occurs when the item is clicked.")]
      public event EventHandler Click
      {
         add { pClick += value; }
         remove { pClick -= value; }
      }

      [Description("Occurs when the cursor moves onto the item.")]
      public event EventHandler Hot
      {
         add { pHot += value; }
         remove { pHot -= value; }
      }

      [Description("Occurs when the cursor moves off the item.")]
      public event EventHandler Cold
      {
         add { pCold += value; }
         remove { pCold -= value; }
      }

      #endregion

      #region Methods

      protected void RaisePropertyChanged(string propertyName)
      {
         if (pPropertyChanged != null)
         {
            pPropertyChanged(this, new PropertyChangedEventArgs(propertyName));
         }
      }

      /// <summary>
      /// Sets the owning bar without touching the bar's Items. Used while the item is being
      /// inserted into those Items.
      /// </summary>
      internal virtual void AttachParent(Bar bar)
      {
         pParent = bar;
      }

      /// <summary>
      /// Called by the designer before a pasted item is deserialised: the deserialiser's Parent
      /// assignment is skipped, and the designer places the item itself once the paste is over.
      /// </summary>
      internal void PrepareForPaste()
      {
         pPasteParent = true;
      }

      /// <summary>
      /// Called after a paste, just before the designer sets the Parent, and on every newly
      /// created item. A paste flag that no Parent assignment consumed is cleared here, so the
      /// designer's own assignment is not skipped.
      /// </summary>
      internal void PasteCompleted()
      {
         pPasteParent = false;
      }

      internal void AddGraphicsItem(IGraphicsItem graphicsItem)
      {
         IGraphicsItem[] graphicsItems = new IGraphicsItem[pGraphicsItems.Length + 1];
         pGraphicsItems.CopyTo(graphicsItems, 0);
         graphicsItems[pGraphicsItems.Length] = graphicsItem;
         pGraphicsItems = graphicsItems;
      }

      internal void ClearGraphicsItems()
      {
         pGraphicsItems = new IGraphicsItem[0];
      }

      internal void FireHotEvent()
      {
         EventUtilities.FireEvent("Hot", pHot, this, new EventArgs());
      }

      internal void FireColdEvent()
      {
         EventUtilities.FireEvent("Cold", pCold, this, new EventArgs());
      }

      /// <summary>
      /// Raises Click. The part that was clicked, or null, lets derived items tell their parts
      /// apart.
      /// </summary>
      internal virtual void FireClickEvent(IGraphicsItem graphicsItem)
      {
         EventUtilities.FireEvent("Click", pClick, this, new EventArgs());
      }

      /// <summary>
      /// Called by the bar's designer when the item is deleted; the designer removes the item
      /// from the bar itself.
      /// </summary>
      internal virtual void ItemDeletedAtDesignTime()
      {
      }

      #endregion
   }
}
