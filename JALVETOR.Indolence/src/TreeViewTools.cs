using System.Security;
using System.Windows.Forms;

namespace JALVETOR.Indolence
{
  // Class for handling TreeView objects.
  public class TreeViewTools
  {
    // Can't be instantiated.
    private TreeViewTools()
    {
    }

    // This method finds a TreeNode based on its full path and expands the nodes required.
    public static TreeNode SelectTreeNode(TreeNodeCollection nodes, string fullpath)
    {
      TreeNode result=null;

      // Searches children before the node itself, so the deepest match is returned and each
      // ancestor on the path is expanded.
      foreach(TreeNode n in nodes)
      {
        if(n.Nodes!=null)
        {
          result=SelectTreeNode(n.Nodes, fullpath);

          if(result!=null)
          {
            n.Expand();
            
            return result;
          }
        }

        // FullPath uses the TreeView PathSeparator, so fullpath must be built with that same
        // separator.
        if(n.FullPath==fullpath)
        {
          n.Expand();
          n.EnsureVisible();

          return n;
        }
      }

      return result;
    }
  }
}
