namespace LordeRia.ChatUtil
{
    //メッセージ受信を通知するイベント
    public delegate void IMReceivedEventHandler(object sender,
        IMReceivedEventArgs e);
}
