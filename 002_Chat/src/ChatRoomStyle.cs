/// <summary>
/// ChatRoomStyle 的摘要说明
/// </summary>
public class ChatRoomStyle
{
    public int UIStyleID
    {
        get { return uistyleid; }
        set { uistyleid = value; }
    }

    public string StyleName
    {
        get { return stylename; }
        set { stylename = value; }
    }


    public int MID
    {
        get { return mid; }
        set { mid = value; }
    }


    public string FontName
    {
        get { return fontname; }
        set { fontname = value; }
    }


    public short FontSize
    {
        get { return fontsize; }
        set { fontsize = value; }
    }


    public short ItaLic
    {
        get { return italic; }
        set { italic = value; }
    }


    public short UnderLine
    {
        get { return underline; }
        set { underline = value; }
    }


    public string FontColor
    {
        get { return fontcolor; }
        set { fontcolor = value; }
    }


    public string BackGroundColor
    {
        get { return backgroundcolor; }
        set { backgroundcolor = value; }
    }


    public string BackGroundImage
    {
        get { return backgroundimage; }
        set { backgroundimage = value; }
    }

   

	public ChatRoomStyle()
	{
		
	}

    /// <summary>
    /// uistyleid and mid are instance fields, so UIStyleID and MID belong to each ChatRoomStyle
    /// instance. Setting them on one object does not change them on others.
    /// </summary>
    private int uistyleid;
    private string stylename;
    private int mid;
    private string fontname;
    private short fontsize;
    private short italic;
    private short underline;
    private string fontcolor;
    private string backgroundcolor;
    private string backgroundimage;

}
