/*
 * Cascades check changes through a tree: checking a node checks and expands its whole subtree,
 * while unchecking a parent clears its descendants. Each programmatic change sets a one-shot flag,
 * so the nested OnBeforeCheck it raises returns early instead of cascading again.
 */
using System;
using System.Windows.Forms;

namespace JaldaRel.UI
{
	public class FTTreeView : TreeView
	{
		private bool ignoreEvents;
		/// <summary>
		/// One-shot flag, set just before each programmatic Checked change and cleared by the very
		/// next OnBeforeCheck.
		/// </summary>
		private bool ignoreEvent;
		
		public bool IgnoreEvents {
			get {return ignoreEvents;}
			set {ignoreEvents=value;}
		}
		
		protected override void WndProc(ref Message m)
		{
			// This message is answered with a zero result and never reaches the base handler.
			if(m.Msg == 515)
			{
				m.Result = IntPtr.Zero;
			}
			else
			{
				base.WndProc(ref m);
			}
		}
		
		protected override void OnBeforeCheck(TreeViewCancelEventArgs e)
		{
			if(IgnoreEvents)
				return;
			
			base.OnBeforeCheck(e);
			
			if(ignoreEvent)
			{
				ignoreEvent=false;
				return;
			}
			if(e.Node == null)
			{
				return;
			}
			if(e.Node.Checked == false)
			{
				CheckAll(e.Node);
				return;
			}
			if(e.Node.Nodes.Count >0)
			{
				if(IsAllChildsChecked(e.Node) == true)
				{
					// Unchecking a fully checked parent takes two clicks: the first clears its
					// descendants but cancels, keeping the parent checked; the second finds
					// unchecked children, so the parent becomes unchecked.
					e.Cancel = true;
					UncheckAll(e.Node);
					return;
				}
				else
				{
					UncheckAll(e.Node);
				}
			}
		}
		
		private void CheckAll(TreeNode treeNode)
		{
			if(treeNode.IsExpanded == false)
			{
				treeNode.Expand();
			}
			foreach (TreeNode item in treeNode.Nodes) 
			{
				if(item.Checked == false)
				{
					ignoreEvent=true;
					item.Checked = true;
				}
				if(item.IsExpanded == false)
				{
					item.Expand();
				}
				CheckAll(item);
			}
		}
		
		private void UncheckAll(TreeNode treeNode)
		{
			foreach (TreeNode item in treeNode.Nodes) 
			{
				if(item.Checked == true)
				{
					ignoreEvent=true;
					item.Checked = false;
				}
				UncheckAll(item);
			}
		}
		
		private bool IsAllChildsChecked(TreeNode treeNode)
		{
			foreach (TreeNode item in treeNode.Nodes) 
			{
				if(item.Checked == false)
				{
					return false;
				}
				if(IsAllChildsChecked(item) == false)
				{
					return false;
				}
			}
			return true;
		}
	}
}
