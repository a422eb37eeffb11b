//------------------------------------------------------------------------------
// Control fields of the page (the designer file), named as the markup's control IDs.
//------------------------------------------------------------------------------

public partial class Admin_Default2 {
    protected UserLogin UserLogin1;
}
