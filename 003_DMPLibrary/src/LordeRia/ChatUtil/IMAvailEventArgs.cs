namespace LordeRia.ChatUtil
{
    //借用可能オブジェクト通知
    public delegate void IMAvailEventHandler(object sender, IMAvailEventArgs e);
}
