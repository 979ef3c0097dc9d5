/*
 * Acts as the parent designer for a bar control and its items. It keeps the bar's Items
 * collection, item Index values, layout and selection in step with what the designer host adds and
 * removes. Initialize caches the bar and subscribes to selection and component add/remove events,
 * and Dispose unsubscribes them. Commands set the bar's CurrentBarItemOperation while they work,
 * so the event handlers can skip or reduce their own bookkeeping. Items pasted inside one host
 * transaction are collected, then inserted, renumbered and selected when that transaction closes.
 * Items restored by an undo are selected once the undo engine reports Undone.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Windows.Forms.Design.Behavior;
using System.Drawing;
using System.Drawing.Design;
using System.Reflection;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// TBarItem needs a parameterless constructor; the designer acts as its own IServiceProvider
    /// through the public GetService below.
    /// </summary>
    internal class BarDesigner<TBar, TBarItem> : ParentControlDesigner, IServiceProvider
        where TBar: Bar
        where TBarItem: BarItem, new()
    {
        #region Public Methods

        /// <summary>
        /// The as-cast leaves pBar null if the component isn't a TBar. AttachEvents comes after
        /// base.Initialize because the designer's GetService resolves services through the
        /// component that base.Initialize records.
        /// </summary>
        public override void Initialize(IComponent component)
        {
            pBar = component as TBar;

            base.Initialize(component);

            AttachEvents();
        }

        /// <summary>
        /// Adds every current item to the base list, so the host treats the items as belonging with
        /// the bar; the list is rebuilt on each read.
        /// </summary>
        public override ICollection AssociatedComponents
        {
            get
            {
                ArrayList associatedComponents = new ArrayList(base.AssociatedComponents);
                foreach (TBarItem item in this.GetItems(pBar))
                {
                    associatedComponents.Add(item);
                }
                return associatedComponents;
            }
        }

        #endregion

        #region Command Methods

        /// <summary>
        /// Creates one item of barItemType inside a single designer transaction and then selects
        /// it. The Adding state makes OnComponentAdded ignore the new component, since this method
        /// selects it itself.
        /// </summary>
        public void AddCommand(Type barItemType)
        {
            TBarItem item = default(TBarItem);
            DesignerTransaction designerTransaction = null;

            try
            {
                pBar.CurrentBarItemOperation = Bar.BarItemOperation.Adding;
                pBar.SuspendLayout();

                IDesignerHost designerHost = (IDesignerHost)GetService(typeof(IDesignerHost));

                designerTransaction = designerHost.CreateTransaction("Add " + typeof(TBarItem).Name);

                item = (TBarItem)BarItemFactory.CreateItem(pBar, barItemType);
            }
            finally
            {
                // The finally block also runs when creation throws: layout resumes, the
                // transaction is committed, SelectBarItem gets null and selects nothing, and the
                // operation returns to Idle.
                pBar.ResumeLayout(false);
                pBar.PerformLayout();

                if (designerTransaction != null)
                {
                    designerTransaction.Commit();
                }

                SelectBarItem(item);

                pBar.CurrentBarItemOperation = Bar.BarItemOperation.Idle;
            }
        }

        /// <summary>
        /// Destroys every item in one transaction named after the bar. The Clearing state lets
        /// OnComponentRemoving drop each item without renumbering the rest after every removal.
        /// </summary>
        public void Clear()
        {
            DesignerTransaction designerTransaction = null;

            try
            {
                pBar.CurrentBarItemOperation = Bar.BarItemOperation.Clearing;
                pBar.SuspendLayout();

                IDesignerHost designerHost = (IDesignerHost)GetService(typeof(IDesignerHost));

                designerTransaction = designerHost.CreateTransaction("Clear " + pBar.Name);
                
                // The count is re-read on each pass and falls only because OnComponentRemoving
                // takes the destroyed item out of the collection.
                while (GetItems(pBar).Count > 0)
                {
                    designerHost.DestroyComponent(GetItems(pBar)[0]);
                }
            }
            finally
            {
                pBar.CurrentBarItemOperation = Bar.BarItemOperation.Idle;
                pBar.ResumeLayout(false);
                pBar.PerformLayout();

                if (designerTransaction != null)
                {
                    designerTransaction.Commit();
                }
            }
        }

        /// <summary>
        /// Runs the Items property's registered UITypeEditor on the current collection, with a
        /// context built from the site's container, the bar, the property descriptor and a provider
        /// wrapping this designer.
        /// </summary>
        public void EditItems()
        {
            BarItemCollectionEditor editor = new BarItemCollectionEditor(typeof(TBarItem));
            
            PropertyDescriptor propertyDescriptor = TypeDescriptor.GetProperties(pBar).Find("Items", true);

            BarServiceProvider serviceProvider = new BarServiceProvider(this);
            BarContext context = new BarContext(Control.Site.Container, pBar, propertyDescriptor, serviceProvider);

            UITypeEditor uiTypeEditor = (UITypeEditor)propertyDescriptor.GetEditor(typeof(UITypeEditor));

            BarItemCollection<TBarItem> newItems = (BarItemCollection<TBarItem>)uiTypeEditor.EditValue(context, serviceProvider, GetItems(pBar));
        }

        #endregion

        #region Misc Methods

        /// <summary>
        /// Errors while saving are handed to ExceptionHandler.Process instead of reaching the
        /// designer host.
        /// </summary>
        public void SaveStyle()
        {
            try
            {
                StyleManager.SaveStyle(pBar);
            }
            catch (Exception exception)
            {
                ExceptionHandler.Process(exception);
            }
        }

        public void ApplyStyle()
        {
            try
            {
                IDesignerHost designerHost = (IDesignerHost)GetService(typeof(IDesignerHost));
                // OnStyleApplied is passed as the callback, so derived designers can react through
                // that override.
                StyleManager.ApplyStyle(pBar, designerHost, new StyleManager.StyleAppliedCallback(OnStyleApplied));
            }
            catch (Exception exception)
            {
                ExceptionHandler.Process(exception);
            }
        }

        public void About()
        {
            AboutDialog aboutDialog = new AboutDialog(pBar.License);

            aboutDialog.ShowDialog();
        }

        #endregion

        #region Protected Methods

        /// <summary>
        /// Unsubscribes before base disposal so no handler runs against a disposed designer; any
        /// exception is reported rather than thrown.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            try
            {
                DetachEvents();

                base.Dispose(disposing);
            }
            catch (Exception exception)
            {
                ExceptionHandler.Process(exception);
            }
        }
        
        /// <summary>
        /// Returning true passes the mouse to the bar at design time. The point arrives in screen
        /// coordinates, hence PointToClient. The bar gets the mouse over an item or where it asks
        /// for mouse input, unless a drag is running or Ctrl is held. Errors yield false.
        /// </summary>
        protected override bool GetHitTest(Point point)
        {
            bool hitTest = false;

            try
            {
                if (!pBusyDragging)
                {
                    if ((Control.ModifierKeys & Keys.Control) != Keys.Control)
                    {
                        Point pointInBar = pBar.PointToClient(point);

                        BarItem barItem = pBar.ItemFromPoint(pointInBar);
                        hitTest = (barItem != null || pBar.MouseInputRequired(pointInBar));
                    }
                }
            }
            catch (Exception exception)
            {
                ExceptionHandler.Process(exception);
            }

            return hitTest;
        }

        /// <summary>
        /// The grid is never drawn over the bar; assignments still reach the base setter, but the
        /// getter keeps returning false.
        /// </summary>
        protected override bool DrawGrid
        {
            get { return false; }

            set { base.DrawGrid = value; }
        }

        #endregion

        #region IServiceProvider Members

        /// <summary>
        /// Makes the base designer's protected GetService public to satisfy IServiceProvider.
        /// </summary>
        public new Object GetService(Type type)
        {
            return base.GetService(type);
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// For one of this bar's items, notifies the item and, unless the bar itself is being
        /// deleted, removes the item from Items, renumbers and lays out. When this bar is removed
        /// while it still has items, each item is destroyed with it.
        /// </summary>
        private void OnComponentRemoving(Object sender, ComponentEventArgs args)
        {
            try
            {
                TBarItem barItem = args.Component as TBarItem;
                if (barItem != null && barItem.Parent == pBar)
                {
                    barItem.ItemDeletedAtDesignTime();

                    if (pBar.CurrentBarItemOperation != Bar.BarItemOperation.DeletingParentBar)
                    {
                        BarItemCollection<TBarItem> items = this.GetItems(pBar);

                        if (items.Contains(barItem))
                        {
                            items.Remove(barItem);
                        }

                        UndoEngine undoEngine = (UndoEngine)GetService(typeof(UndoEngine));

                        // Renumbering is skipped during Clear, where every item goes anyway, and
                        // while an undo is running; no undo engine at all counts as no undo.
                        if (pBar.CurrentBarItemOperation != Bar.BarItemOperation.Clearing)
                        {
                            if ((undoEngine == null) || (!undoEngine.UndoInProgress))
                            {
                                UpdateItemsIndex();
                            }
                        }

                        pBar.PerformLayout();
                    }
                }
                else
                {
                    TBar bar = args.Component as TBar;
                    if (bar != null && bar == pBar && this.GetItems(pBar).Count > 0)
                    {
                        IDesignerHost designerHost = (IDesignerHost)GetService(typeof(IDesignerHost));

                        BarItemCollection<TBarItem> itemsCache = this.GetItems(pBar);

                        // DeletingParentBar makes the nested OnComponentRemoving call for each
                        // item skip editing Items, so the collection walked below isn't changed
                        // under the loop.
                        pBar.CurrentBarItemOperation = Bar.BarItemOperation.DeletingParentBar;
                        pBar.SuspendLayout();

                        foreach (TBarItem item in itemsCache)
                        {
                            designerHost.DestroyComponent(item);
                        }

                        pBar.ResumeLayout(false);
                        pBar.CurrentBarItemOperation = Bar.BarItemOperation.Idle;
                    }
                }
            }
            catch (Exception exception)
            {
                ExceptionHandler.Process(exception);
            }
        }

        /// <summary>
        /// Handles components added after the bar is initialised and outside document loading,
        /// which also raises ComponentAdded. If this bar itself arrives inside a transaction, its
        /// layout is held until the transaction closes. An item added during an undo is queued for
        /// reselection, and any other item goes to the paste batch.
        /// </summary>
        private void OnComponentAdded(Object sender, ComponentEventArgs args)
        {
            try
            {
                IDesignerHost designerHost = (IDesignerHost)GetService(typeof(IDesignerHost));

                if (pBar.Initialised && designerHost != null && !designerHost.Loading)
                {
                    TBarItem item = args.Component as TBarItem;
                    TBar bar = args.Component as TBar;

                    if (pBar.CurrentBarItemOperation != Bar.BarItemOperation.Adding)
                    {
                        if (bar != null)
                        {
                            if (bar == pBar)
                            {
                                if (designerHost.InTransaction)
                                {
                                    // While this host reference is set, ProcessPasteOperation
                                    // opens no new batch.
                                    pCurrentDesignerHost = designerHost;
                                    pCurrentDesignerHost.TransactionClosed += new DesignerTransactionCloseEventHandler(OnPasteBarTransactionClosed);

                                    // Lays out once now, then holds further layout until
                                    // OnPasteBarTransactionClosed resumes it.
                                    bar.PerformLayout();
                                    bar.SuspendLayout();
                                }
                            }
                        }
                        else if (item != null)
                        {
                            UndoEngine undoEngine = (UndoEngine)GetService(typeof(UndoEngine));

                            if ((undoEngine != null) && (undoEngine.UndoInProgress))
                            {
                                AttachToUndoneEvent(undoEngine);
                                pUndoneComponents.Add(item);
                            }
                            else
                            {
                                ProcessPasteOperation(designerHost, item);
                            }
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                ExceptionHandler.Process(exception);
            }
        }

        /// <summary>
        /// Unsubscribes, then selects the items re-added during the undo. Because detaching nulls
        /// pCurrentUndoEngine, the next undo gets a fresh list from AttachToUndoneEvent.
        /// </summary>
        private void OnUndone(Object sender, EventArgs e)
        {
            DetachFromUndoneEvent();

            ISelectionService selectionService = (ISelectionService)GetService(typeof(ISelectionService));

            selectionService.SetSelectedComponents(pUndoneComponents, SelectionTypes.Replace);
        }

        private void OnSelectionChanged(Object sender, EventArgs e)
        {
            pBar.Invalidate();
        }

        /// <summary>
        /// Ends the wait started in OnComponentAdded. A new delegate to the same method and target
        /// removes the earlier subscription, and the held layout then runs.
        /// </summary>
        private void OnPasteBarTransactionClosed(object sender, DesignerTransactionCloseEventArgs e)
        {
            pCurrentDesignerHost.TransactionClosed -= new DesignerTransactionCloseEventHandler(OnPasteBarTransactionClosed);
            pCurrentDesignerHost = null;

            pBar.ResumeLayout(false);
            pBar.PerformLayout();
        }

        /// <summary>
        /// With no batch open, pPastedComponents is null and only the layout is resumed.
        /// </summary>
        private void OnPasteBarItemTransactionClosed(object sender, DesignerTransactionCloseEventArgs e)
        {
            if (pCurrentDesignerHost != null)
            {
                pCurrentDesignerHost.TransactionClosed -= new DesignerTransactionCloseEventHandler(OnPasteBarItemTransactionClosed);
                pCurrentDesignerHost = null;
            }

            if (pPastedComponents != null)
            {
                // Since we are adding a bunch of items
                // simultaneously (as a tray), we need to first do
                // a sort by index to ensure that we add them one by
                // one on an ascending basis. Otherwise we can run
                // into problems with:
                // 1. Duplicate indexes being added
                // 2. Indexes incrementing beyond current item count
                // in the BarItemCollection

                pPastedComponents.Sort(new BarItemIndexComparer<TBarItem>());

                // Move items as necessary to account for new comers
                MoveItemsForInsertion(pBar, pPasteIndex, pPastedComponents.Count);

                // Add them now in a sequential manner
                InsertItems(pBar, pPasteIndex, pPastedComponents);

                // Select all the pasted items
                ISelectionService selectionService = (ISelectionService)GetService(typeof(ISelectionService));
                if (selectionService != null)
                {
                    selectionService.SetSelectedComponents(pPastedComponents);
                }
                // Resetting lets the next paste transaction open a new batch; -1 marks that no
                // paste index is set.
                pPastedComponents = null;
                pPasteIndex = -1;
            }

            pBar.ResumeLayout(false);
            pBar.PerformLayout();
        }

        /// <summary>
        /// This empty hook is passed as the ApplyStyle callback; derived designers override it to
        /// act after a style is applied.
        /// </summary>
        protected virtual void OnStyleApplied()
        {
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Both services are used without null checks, so they must be available when Initialize
        /// runs; DetachEvents tolerates either one missing.
        /// </summary>
        private void AttachEvents()
        {
            ISelectionService selectionService = (ISelectionService)GetService(typeof(ISelectionService));
            IComponentChangeService componentChangeService = (IComponentChangeService)GetService(typeof(IComponentChangeService));

            selectionService.SelectionChanged += new EventHandler(OnSelectionChanged);
            componentChangeService.ComponentRemoving += new ComponentEventHandler(OnComponentRemoving);
            componentChangeService.ComponentAdded += new ComponentEventHandler(OnComponentAdded);
        }

        private void DetachEvents()
        {
            ISelectionService selectionService = (ISelectionService)this.GetService(typeof(ISelectionService));
            IComponentChangeService componentChangeService = (IComponentChangeService)this.GetService(typeof(IComponentChangeService));

            if (selectionService != null)
            {
                selectionService.SelectionChanged -= new EventHandler(OnSelectionChanged);
            }

            if (componentChangeService != null)
            {
                componentChangeService.ComponentRemoving -= new ComponentEventHandler(OnComponentRemoving);
                componentChangeService.ComponentAdded -= new ComponentEventHandler(OnComponentAdded);
            }
        }

        /// <summary>
        /// Reads the public Items property of the bar's runtime type through reflection. Returns
        /// null if the value isn't a BarItemCollection&lt;TBarItem&gt;.
        /// </summary>
        private BarItemCollection<TBarItem> GetItems(Control bar)
        {
            PropertyInfo propertyInfo = bar.GetType().GetProperty("Items");
            object value = propertyInfo.GetValue(bar, null);

            return value as BarItemCollection<TBarItem>;
        }

        /// <summary>
        /// Resubscribes and starts an empty list only when the engine changes, so later items from
        /// the same undo join the existing list.
        /// </summary>
        private void AttachToUndoneEvent(UndoEngine undoEngine)
        {
            if (pCurrentUndoEngine != undoEngine)
            {
                if (pCurrentUndoEngine != null)
                {
                    pCurrentUndoEngine.Undone -= new EventHandler(OnUndone);
                }
                pCurrentUndoEngine = undoEngine;
                if (pCurrentUndoEngine != null)
                {
                    pCurrentUndoEngine.Undone += new EventHandler(OnUndone);
                }

                pUndoneComponents = new List<TBarItem>();
            }
        }

        private void DetachFromUndoneEvent()
        {
            if (pCurrentUndoEngine != null)
            {
                pCurrentUndoEngine.Undone -= new EventHandler(OnUndone);
            }

            pCurrentUndoEngine = null;
        }

        /// <summary>
        /// Replaces the selection with the item, and null is ignored. A SideBarItem also becomes
        /// the bar's SelectedItem.
        /// </summary>
        private void SelectBarItem(Component barItem)
        {
            if (barItem != null)
            {
                ISelectionService selectionService = (ISelectionService)GetService(typeof(ISelectionService));

                selectionService.SetSelectedComponents(new Component[] { barItem });

                BarItem item = (BarItem)barItem;

                if (item is SideBarItem)
                {
                    pBar.SelectedItem = item;
                }
            }
        }

        /// <summary>
        /// Sets each item's Index to its position; for example, after the item at 1 is removed from
        /// 0, 1, 2, the survivors go from 0 and 2 to 0 and 1. A transaction opens only when none is
        /// open; otherwise the edits join the running one.
        /// </summary>
        private void UpdateItemsIndex()
        {
            IDesignerHost designerHost = (IDesignerHost)GetService(typeof(IDesignerHost));
            DesignerTransaction dt = null;
            BarItemCollection<TBarItem> items = this.GetItems(pBar);

            pBar.SuspendLayout();

            if (!designerHost.InTransaction)
            {
                dt = designerHost.CreateTransaction("Updating " + pBar.Name + " Items index");
            }

            for (int index = 0; index < items.Count; index++)
            {
                PropertyDescriptor propertyDescriptor = TypeDescriptor.GetProperties(items[index]).Find("Index", false);

                propertyDescriptor.SetValue(items[index], index);
            }

            if (dt != null)
            {
                dt.Commit();
            }

            pBar.ResumeLayout(true);
        }

        /// <summary>
        /// A selected bar gives that bar and no item. A selected item gives the item and its
        /// Parent, if that Parent is a TBar. Anything else gives two nulls.
        /// </summary>
        private void GetSelectedBarAndItem(out TBar commandPanel, out TBarItem commandPanelItem)
        {
            ISelectionService selectionService = (ISelectionService)this.GetService(typeof(ISelectionService));

            commandPanel = selectionService.PrimarySelection as TBar;
            commandPanelItem = default(TBarItem);

            if (commandPanel == null)
            {
                commandPanelItem = selectionService.PrimarySelection as TBarItem;

                if (commandPanelItem != null)
                {
                    commandPanel = commandPanelItem.Parent as TBar;
                }
            }
        }

        /// <summary>
        /// A selected bar appends at the end, so Count 3 gives 3. A selected item inserts after
        /// itself, so position 1 gives 2. No bar, or an item missing from Items (IndexOf -1 plus
        /// 1), gives 0.
        /// </summary>
        private int GetPasteIndex(TBar commandPanel, TBarItem commandPanelItem)
        {
            int index = 0;

            if (commandPanel != null)
            {
                if (commandPanelItem == null)
                {
                    index = GetItems(commandPanel).Count;
                }
                else
                {
                    index = GetItems(commandPanel).IndexOf(commandPanelItem) + 1;
                }
            }

            return index;
        }

        /// <summary>
        /// Acts only when the selection belongs to this bar. The first item in a host transaction
        /// opens a batch: it subscribes to TransactionClosed, creates the list, fixes the paste
        /// index and suspends layout. Later items in that transaction only join the list.
        /// </summary>
        private void ProcessPasteOperation(IDesignerHost designerHost, TBarItem item)
        {
            TBar commandPanel;
            TBarItem commandPanelItem;
            GetSelectedBarAndItem(out commandPanel, out commandPanelItem);

            if ((commandPanel == pBar) && (item != null))
            {
                if (pCurrentDesignerHost == null && designerHost.InTransaction)
                {
                    pCurrentDesignerHost = designerHost;
                    pCurrentDesignerHost.TransactionClosed += new DesignerTransactionCloseEventHandler(OnPasteBarItemTransactionClosed);

                    pPastedComponents = new List<TBarItem>();
                    pPasteIndex = GetPasteIndex(commandPanel, commandPanelItem);

                    pBar.SuspendLayout();
                }

                // Prepare the BarItem for pasting
                item.PrepareForPaste();

                // Delay until all components are part of the tray
                // This prevents extra layouts and redraws until
                // all the components have been added AND loaded.
                pPastedComponents.Add(item);
            }
        }
        
        /// <summary>
        /// For items at 0, 1 and 2, with insertIndex 2 and two pasted items, the item at 2 gets
        /// Index 4, which leaves 2 and 3 free for InsertItems.
        /// </summary>
        private void MoveItemsForInsertion(TBar bar, int insertIndex, int numberOfItems)
        {
            // Move all items from insert index position onwards
            // by number of items being added
            BarItemCollection<TBarItem> items = this.GetItems(bar);

            for (int index = insertIndex; index < items.Count; index++)
            {
                PropertyDescriptor propertyDescriptor = TypeDescriptor.GetProperties(items[index]).Find("Index", false);

                propertyDescriptor.SetValue(items[index], index + numberOfItems);
            }
        }

        /// <summary>
        /// Each pasted item, in sorted order, gets this bar as Parent and Index insertIndex plus
        /// its list position, so the items land in consecutive ascending slots.
        /// </summary>
        private void InsertItems(TBar bar, int insertIndex, List<TBarItem> items)
        {
            for (int index = 0; index < items.Count; index++)
            {
                TBarItem item = items[index];

                // IMPORTANT: GDI objects on barItem have been deserialised,
                // but may contain bad references to images etc, since
                // all referencing is based on resource key lookup, and
                // key look up is global on the form. Due to this bug,
                // we call this method that forces the GDI objects to be
                // retrieved from object resource service.
                item.PasteCompleted();

                PropertyDescriptor propertyDescriptor = TypeDescriptor.GetProperties(items[index]).Find("Parent", false);

                propertyDescriptor.SetValue(items[index], bar);

                PropertyDescriptor propertyDescriptor1 = TypeDescriptor.GetProperties(items[index]).Find("Index", false);

                propertyDescriptor1.SetValue(items[index], insertIndex + index);
            }
        }

        #endregion

        #region Instance Variables

        private TBar pBar;
        private Point pDragStartPoint;
        /// <summary>
        /// While true, GetHitTest reports no hit.
        /// </summary>
        private bool pBusyDragging;
        private UndoEngine pCurrentUndoEngine;
        /// <summary>
        /// This host's TransactionClosed is subscribed while a bar or item paste is pending; the
        /// field is null otherwise.
        /// </summary>
        private IDesignerHost pCurrentDesignerHost;
        /// <summary>
        /// Holds the items of the current paste transaction, or null when no batch is open.
        /// </summary>
        private List<TBarItem> pPastedComponents;
        private List<TBarItem> pUndoneComponents;
        private int pPasteIndex;

        #endregion
    }
}
