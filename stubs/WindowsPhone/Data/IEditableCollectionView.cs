// Stand-in for Silverlight's System.ComponentModel.IEditableCollectionView: the members the grid library calls.
namespace System.ComponentModel
{
    /// <summary>A collection view that edits one item at a time.</summary>
    public interface IEditableCollectionView
    {
        /// <summary>The item being edited, or null.</summary>
        object CurrentEditItem { get; }
        /// <summary>Whether an item is being edited.</summary>
        bool IsEditingItem { get; }
        /// <summary>Whether the edit in progress can be undone.</summary>
        bool CanCancelEdit { get; }
        /// <summary>Begins editing an item.</summary>
        void EditItem(object item);
        /// <summary>Ends the edit and keeps the changes.</summary>
        void CommitEdit();
        /// <summary>Ends the edit and undoes the changes.</summary>
        void CancelEdit();
    }
}
