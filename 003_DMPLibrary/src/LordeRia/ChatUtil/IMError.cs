namespace LordeRia.ChatUtil
{
    //エラーのタイプ
    public enum IMError : byte
    {
        //名前が２文字以下のために，ログインできない
        TooUserName = 3,
        //パスワードが２文字以下のために，ログインできない
        TooPassword = 4,
        //すでに存在する名前でログインした．
        Exists = 5,
        //接続しようとした名前を含む掲示板が存在しない．
        NoExists = 6,
        //パスワードが合っていない
        WrongPassword = 7

    }
}
