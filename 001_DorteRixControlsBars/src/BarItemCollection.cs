using System;
using System.Collections;
using System.ComponentModel;

namespace DorteRix.Controls.Bars {

	[Serializable]
	public class BarItemCollection<T> : CollectionBase where T:BarItem {

		private Bar pBar;

		public T this[int index] {
			get {
				return (T)List[index];
			}
			set {
				T old=(T)List[index];
				UnsubscribeToNotifyChanged(old);
				// This goes through OnSet, so the replacement is not named, initialised or
				// re-indexed here.
				List[index]=value;
				SubscribeToNotifyChanged(value);
				RaiseChangedEvent(BarItemCollectionChangedEventArgs.TypeOfChange.Modify,"");
			}
		}

		// Returns an item by its name.
		public T this[string name] {
			get {
				return GetItem(name);
			}
			set {
				T old=GetItem(name);
				// GetItem throws for an unknown name, so i is never -1.
				int i=List.IndexOf(old);
				this[i]=value;
			}
		}

		// Constructor.
		internal BarItemCollection(Bar bar) {
			this.pBar=bar;
		}

		// Adds a new item into the collection.
		public int Add(T newItem) {
			return List.Add(newItem);
		}

		// Clears the collection.
		public new void Clear() {
			List.Clear();
		}

		// Returns whether the collection cotains a particular item.
		public bool Contains(T item) {
			return List.Contains(item);
		}

		// Gets the index of the specified item.
		public int IndexOf(T item) {
			return List.IndexOf(item);
		}

		// Inserts an item into the collection.
		public void Insert(int index,T item) {
			List.Insert(index,item);
		}

		// Removes an item from the collection.
		public void Remove(T item) {
			List.Remove(item);
		}

		// Removes the item with the specified index from the collection.
		public new void RemoveAt(int index) {
			List.RemoveAt(index);
		}

		// Occurs when any property of the collection is changed.
		internal event BarItemCollectionChangedEventHandler Changed;

		// Sorts the items on their index.
		internal void SortOnIndex() {
			// InnerList is used so that sorting does not run the insert, remove or set hooks.
			InnerList.Sort(new BarItemIndexComparer());
		}

		// Find the item by name specified.
		internal T Find(string name) {
			foreach(T item in List) {
				// The first item with a matching name is returned, or null if none matches.
				if(item.Name==name) return item;
			}
			return null;
		}

		// Performs post actions after adding an item.
		protected override void OnInsertComplete(int index,object value) {
			base.OnInsertComplete(index,value);
			T item=(T)value;
			if(item!=null) {
				// Before the bar is initialised, items are only subscribed and reported. In design
				// mode, naming, initialising and re-indexing are skipped, but Changed is still
				// raised.
				if(pBar.Initialised) {
					if(!pBar.IsDesignMode) {
						ManageItemName(item);
						BarItemFactory.InitialiseItem(true,false,pBar,item,index);
						UpdateItemsIndex();
					}
					RaiseChangedEvent(BarItemCollectionChangedEventArgs.TypeOfChange.Add,"");
				}
				SubscribeToNotifyChanged(item);
				pBar.OnItemAdded(Count);
			}
		}

		// Performs post actions after removing an item.
		protected override void OnRemoveComplete(int index,object value) {
			base.OnRemoveComplete(index,value);
			UnsubscribeToNotifyChanged((BarItem)value);
			if(!pBar.IsDesignMode) {
				UpdateItemsIndex();
			}
			RaiseChangedEvent(BarItemCollectionChangedEventArgs.TypeOfChange.Delete,"");
			// Check whether the selected item needs updating.
			if(value==(object)pBar.SelectedItem) {
				if(List.Count>0)
					pBar.SelectedItem=this[0];
				else
					pBar.SelectedItem=null;
			}
		}

		// Perfroms actions before clearing all the items.
		protected override void OnClear() {
			// Handlers are detached before the items leave the list, because none remain
			// afterwards.
			foreach(T item in List) {
				UnsubscribeToNotifyChanged(item);
			}
			base.OnClear();
		}

		// Perfroms actions after clearing all the items.
		protected override void OnClearComplete() {
			base.OnClearComplete();
			RaiseChangedEvent(BarItemCollectionChangedEventArgs.TypeOfChange.Cleared,"");
			// No item remains, so nothing can stay selected.
			if(pBar.SelectedItem!=null)
				pBar.SelectedItem=null;
		}

		// Subscribes to an item that can notify its properties changes.
		private void SubscribeToNotifyChanged(BarItem item) {
			item.PropertyChanged+=new PropertyChangedEventHandler(OnPropertyChanged);
		}

		// Unsubscribes to an item that can notify its properties changes.
		private void UnsubscribeToNotifyChanged(BarItem item) {
			item.PropertyChanged-=new PropertyChangedEventHandler(OnPropertyChanged);
		}

		// Called when the properties of an item change.
		private void OnPropertyChanged(object sender,PropertyChangedEventArgs args) {
			RaiseChangedEvent(BarItemCollectionChangedEventArgs.TypeOfChange.Modify,args.PropertyName);
		}

		// Raises the changed event.
		private void RaiseChangedEvent(BarItemCollectionChangedEventArgs.TypeOfChange typeOfChange,string property) {
			if(Changed!=null) {
				BarItemCollectionChangedEventArgs e=new BarItemCollectionChangedEventArgs(typeOfChange,property);
				Changed(this,e);
			}
		}

		// Validates that the specified name is unique against the existing items in the collection.
		private void ValidateName(BarItem newItem) {
			foreach(BarItem item in List) {
				// The new item is already in the list when this runs from OnInsertComplete, so it
				// is skipped to avoid matching its own name.
				if(item!=newItem && item.Name==newItem.Name)
					throw new ApplicationException("Cannot add an item called '"+newItem.Name+"' as there is already such an item present. The names of the items must be unique.");
			}
		}

		// Validates the name of the new item
		private void ManageItemName(T newItem) {
			if(newItem.Name!="") 
				ValidateName(newItem);
			else
				newItem.Name=MakeUniqueName(newItem);
		}

		// Creates a name for the item if one is not specified.
		private string MakeUniqueName(BarItem newItem) {
			string baseName=newItem.GetType().Name;
			int countSoFar=0;
			foreach(BarItem item in List) {
				// Only names that start with the type name and end in digits count. With items
				// "BarItem2", "BarItem7" and "BarItemX", the highest suffix is 7 and the result is
				// "BarItem8".
				if(item!=newItem && item.Name.Length>=baseName.Length && item.Name.Substring(0,baseName.Length)==baseName)
					countSoFar=Math.Max(countSoFar,IntegerValueOf(item.Name.Substring(baseName.Length)));
			}
			countSoFar++;
			return baseName+countSoFar.ToString();
		}

		// Gets the integer value of a string, if it represents an integer, zero otherwise.
		private int IntegerValueOf(string stringValue) {
			if(stringValue.Length==0)
				return 0;
			foreach(char c in stringValue) {
				if(!char.IsDigit(c))
					return 0;
			}
			return int.Parse(stringValue);
		}

		// Gets the item with the specified name, throws an exception if it cannot be found.
		private T GetItem(string name) {
			T result=Find(name);
			if(result==null) 
				throw new ApplicationException(String.Format("The item '{0}' is undefined.",name));
			return result;
		}

		// Updates each items index in the aggregated collection.
		void UpdateItemsIndex() {
			// Layout is suspended while indexes change. ResumeLayout(false) does not force an
			// immediate layout.
			pBar.SuspendLayout();
			try {
				PropertyDescriptor indexProperty=TypeDescriptor.GetProperties(typeof(BarItem)).Find("Index",false);
				for(int i=0;i<Count;i++) {
					BarItem item=(BarItem)List[i];
					// Only items whose index differs are written.
					if(item.Index!=i) {
						indexProperty.SetValue(item,i);
					}
				}
				// Index now equals list position for every item, so sorting leaves the order
				// unchanged.
				SortOnIndex();
			} finally {
				pBar.ResumeLayout(false);
			}
		}

	} // End of class.

} // End of namespace.
