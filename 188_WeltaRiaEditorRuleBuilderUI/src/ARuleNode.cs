using System.Collections.Generic;
using System.ComponentModel;
using System.Collections.ObjectModel;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.RuleBuilder.UI {
	/// <summary>
	/// Defines a portion of a rule
	/// </summary>
	public abstract class ARuleNode : INotifyPropertyChanged {
		ObservableCollection<ARuleNode> m_oChildRules;
		bool m_bIsExpanded;
		bool m_bIsSelected;

		public abstract string Name { get; set; }

		public abstract List<string> Values { get; set; }

		public abstract string Description { get; }

		public abstract int Height { get; }

		public abstract int ParentGroupID { get; set; }

		public abstract int ID { get; set; }

		public abstract int Order { get; set; }

		public abstract SimpleRuleTypes RuleType { get; set; }

		public abstract bool MatchesFilterString(string FilterString);

		/// <summary>
		/// Gets/sets the collection of child rules.
		/// </summary>
		public ObservableCollection<ARuleNode> ChildRules {
			get { return m_oChildRules; }
			set {
				m_oChildRules = value;
				// Each assignment adds a handler to the new collection; items already in it are
				// not subscribed, and assigning null throws here.
				m_oChildRules.CollectionChanged += new System.Collections.Specialized.NotifyCollectionChangedEventHandler(m_oChildRules_CollectionChanged);
			}
		}

		/// <summary>
		/// Only added items get the handler; removed or replaced children keep their subscription
		/// to this node.
		/// </summary>
		void m_oChildRules_CollectionChanged(object sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e) {
			if (e.NewItems != null) {
				foreach (ARuleNode node in e.NewItems) {
					node.PropertyChanged += new PropertyChangedEventHandler(node_PropertyChanged);
				}
			}
		}

		/// <summary>
		/// Bubbles a child's IsExpanded change up, so a view bound to this node re-reads the
		/// derived value above.
		/// </summary>
		void node_PropertyChanged(object sender, PropertyChangedEventArgs e) {
			if (e.PropertyName == "IsExpanded") { NotifyPropertyChanged("IsExpanded"); }
		}

		/// <summary>
		/// Gets/sets whether this node is expanded in the rule tree view.
		/// </summary>
		public bool IsExpanded {
			// Throws if ChildRules was never set, since the field starts null.
			get {
				// A node reports expanded whenever any child is expanded, so expanding a
				// descendant keeps its ancestors open even if their own flag is false.
				foreach (ARuleNode child in ChildRules) {
					if (child.IsExpanded) { return true; }
				}

				return m_bIsExpanded;
			}
			set {
				this.m_bIsExpanded = value;
				this.NotifyPropertyChanged("IsExpanded");
			}
		}

		/// <summary>
		/// Gets/sets whether this node is selected in the rule tree view.
		/// </summary>
		public bool IsSelected  {
			get { return m_bIsSelected; }
			set { 
				this.m_bIsSelected = value;
				this.NotifyPropertyChanged("IsSelected");
			}
		}


		/// <summary>
		/// Used for data binding to notify GUI elements when property values have changed.
		/// </summary>
		public event PropertyChangedEventHandler PropertyChanged;

		/// <summary>
		/// Used to notify the GUI when a property has changed.
		/// </summary>
		/// <param name="info"></param>
		protected void NotifyPropertyChanged(string info) {
			// With no listeners the event is null, so this check keeps the raise from throwing.
			if (this.PropertyChanged != null) {
				this.PropertyChanged(this, new PropertyChangedEventArgs(info));
			}
		}

		/// <summary>
		/// Gets/sets the parent node for this node.
		/// </summary>
		public ARuleNode NodeParent { get; set; }

		/// <summary>
		/// Returns whether or not errors have been found when evaluating the current rule set.
		/// </summary>
		public bool HasErrors { get; set; }

		public int RuleIndex { get; set; }
	}
}
