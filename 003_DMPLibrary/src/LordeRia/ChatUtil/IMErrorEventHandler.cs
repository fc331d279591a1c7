namespace LordeRia.ChatUtil
{
    //エラーを送信元に通知するイベントドリブンメソッド
    public delegate void IMErrorEventHandler(object sender,
        IMErrorEventArgs e);
}
