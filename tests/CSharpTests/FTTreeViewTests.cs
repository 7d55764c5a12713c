/*
 * Tests the check-box behaviour of FTTreeView on a tree with two roots. Ticking a node ticks its
 * whole subtree. Unticking a fully ticked node keeps the node ticked and clears its descendants,
 * while unticking a partly ticked node also unticks the node itself. IgnoreEvents turns off both
 * the cascade and the cancel. Each MakeTree call reassigns the shared static tree, so a test can
 * toggle IgnoreEvents on the control that holds its own nodes.
 */
using System.Windows.Forms;
using JaldaRel.UI;
using Xunit;

namespace CSharpTests
{
    public class FTTreeViewTests
    {
        private static FTTreeView tree;

        // root -> child -> grandchild, plus a second root with one child.
        private static TreeNode MakeTree(out TreeNode child, out TreeNode grandchild, out TreeNode other)
        {
            tree = new FTTreeView { CheckBoxes = true };
            tree.CreateControl();
            var root = tree.Nodes.Add("root");
            child = root.Nodes.Add("child");
            grandchild = child.Nodes.Add("grandchild");
            other = tree.Nodes.Add("other");
            other.Nodes.Add("otherChild");
            return root;
        }

        [Fact]
        public void TickingNodeTicksWholeSubtree()
        {
            var root = MakeTree(out var child, out var grandchild, out _);
            root.Checked = true;
            Assert.True(root.Checked && child.Checked && grandchild.Checked);
        }

        [Fact]
        public void SecondTickAfterCascadeStillCascades()
        {
            // The cascade from the first root must not stop a later tick on the second root from
            // cascading to its child.
            var root = MakeTree(out _, out _, out var other);
            root.Checked = true;
            other.Checked = true;
            Assert.True(other.Checked);
            Assert.True(other.Nodes[0].Checked);
        }

        [Fact]
        public void UntickingFullyTickedNodeKeepsItAndClearsDescendants()
        {
            var root = MakeTree(out var child, out var grandchild, out _);
            root.Checked = true;
            root.Checked = false;
            Assert.True(root.Checked);
            Assert.False(child.Checked);
            Assert.False(grandchild.Checked);
        }

        [Fact]
        public void UntickingPartlyTickedNodeUnticksItAndClearsDescendants()
        {
            var root = MakeTree(out var child, out var grandchild, out _);
            root.Checked = true;
            // The grandchild is unticked with events off, so root stays ticked while its subtree
            // is only partly ticked.
            tree.IgnoreEvents = true;
            grandchild.Checked = false;
            tree.IgnoreEvents = false;
            root.Checked = false;
            Assert.False(root.Checked);
            Assert.False(child.Checked);
        }

        [Fact]
        public void IgnoreEventsStopsTickCascadeAndUntickCancel()
        {
            var root = MakeTree(out var child, out var grandchild, out _);
            tree.IgnoreEvents = true;
            root.Checked = true;
            Assert.False(child.Checked);
            child.Checked = true;
            grandchild.Checked = true;
            // With events off, unticking root is neither cancelled nor passed down, so the child
            // and grandchild keep their ticks.
            root.Checked = false;
            Assert.False(root.Checked);
            Assert.True(child.Checked && grandchild.Checked);
        }
    }
}
