public partial class ChatNew_room_MisTree
{
    protected Control_MisTree_MisTreeView MisTreeView1;
}
