// Stand-in for the Infragistics tree (Infragistics.Win.UltraWinTree.UltraTree), built on a Windows Forms TreeView.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTree
{
	public partial class UltraTree : TreeView
	{
		public UltraTree()
		{
			Override = new Override(this);
			HideSelection = false;
		}

		public new TreeNodesCollection Nodes => new TreeNodesCollection(base.Nodes);

		/// <summary>
		/// Holds at most the one selected node of the TreeView, unlike the Infragistics tree, which
		/// can select several nodes.
		/// </summary>
		public SelectedNodesCollection SelectedNodes => new SelectedNodesCollection(SelectedNode as UltraTreeNode);

		public Override Override { get; }

		public new event AfterNodeSelectEventHandler AfterSelect;

		protected override void OnAfterSelect(TreeViewEventArgs e)
		{
			base.OnAfterSelect(e);
			AfterSelect?.Invoke(this, new SelectEventArgs(SelectedNodes));
		}
	}

	public delegate void AfterNodeSelectEventHandler(object sender, SelectEventArgs e);

	public partial class SelectEventArgs : EventArgs
	{
		public SelectEventArgs(SelectedNodesCollection newSelections) { NewSelections = newSelections; }
		public SelectedNodesCollection NewSelections { get; }
	}

	public partial class SelectedNodesCollection : IEnumerable<UltraTreeNode>
	{
		private readonly List<UltraTreeNode> _nodes = new List<UltraTreeNode>();
		public SelectedNodesCollection(UltraTreeNode node) { if (node != null) _nodes.Add(node); }
		public int Count => _nodes.Count;
		public UltraTreeNode this[int index] => _nodes[index];
		public IEnumerator<UltraTreeNode> GetEnumerator() => _nodes.GetEnumerator();
		IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
	}

	public enum SortType { Default, None, Ascending, Descending }

	public partial class Override
	{
		private readonly UltraTree _tree;
		private SortType _sort;
		public Override(UltraTree tree) { _tree = tree; }
		public SortType Sort
		{
			get { return _sort; }
			// Only Ascending sorts in this stub; Descending leaves the nodes in the order they
			// were added, unlike Infragistics, which sorts them in reverse.
			set { _sort = value; _tree.Sorted = value == SortType.Ascending; }
		}
	}

	public partial class UltraTreeNode : TreeNode
	{
		public UltraTreeNode(string key, string text) : base(text) { Name = key; }
		public string Key => Name;
		public new UltraTreeNode Parent => base.Parent as UltraTreeNode;
		public new TreeNodesCollection Nodes => new TreeNodesCollection(base.Nodes);
	}

	public partial class TreeNodesCollection : IEnumerable<UltraTreeNode>
	{
		private readonly TreeNodeCollection _nodes;
		public TreeNodesCollection(TreeNodeCollection nodes) { _nodes = nodes; }
		public int Count => _nodes.Count;
		public UltraTreeNode this[int index] => (UltraTreeNode)_nodes[index];
		public UltraTreeNode this[string key] => this.FirstOrDefault(n => n.Key == key);

		public UltraTreeNode Add(string key, string text)
		{
			UltraTreeNode node = new UltraTreeNode(key, text);
			Add(node);
			return node;
		}

		// Keys are unique: a second node with the same key is refused, as the tree's callers expect.
		public void Add(UltraTreeNode node)
		{
			if (this[node.Key] != null)
				throw new ArgumentException("Key already exists: " + node.Key);
			_nodes.Add(node);
		}

		public void Clear() { _nodes.Clear(); }
		public IEnumerator<UltraTreeNode> GetEnumerator() => _nodes.Cast<UltraTreeNode>().GetEnumerator();
		IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
	}
}
