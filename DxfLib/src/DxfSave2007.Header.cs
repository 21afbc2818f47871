/*
 * Writes a fixed run of text lines to the caller's StreamWriter, almost all of them entries
 * fetched by number from StringTable, so the output is set by that table apart from two computed
 * values. The lines form small blocks, most of four lines: a first entry, a second entry from a
 * short set (Text221, Text245, Text218 and a few others), and a last entry. Text217 sits between
 * consecutive blocks, though not after the opening pair nor before the closing pair. The only
 * shared state touched is ObjLib.ActiveDocHost.globalltscale, which is read, forced to 1 when
 * exactly 0, and written out. Nothing is opened, flushed or closed here, so the writer's lifetime
 * and any I/O exception belong to the caller.
 */
using Microsoft.VisualBasic;
using ObjLib;
using System;
using System.IO;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using App.Text;

namespace DxfLib
{
    public partial class DxfSave2007
    {
        /// <summary>
        /// Runs once from top to bottom, and its only branch is the globalltscale check. Each
        /// WriteLine appends the writer's own NewLine, so line endings follow whatever the caller
        /// configured. A null writer throws at the first call. Any exception stops the sequence
        /// partway, leaving the earlier lines in the writer. Blocks are told apart only by their
        /// position in the sequence, so one added or dropped WriteLine shifts every later block out
        /// of its alignment.
        /// </summary>
        public void DxfSaveHeader(StreamWriter file)
        {
            // Text208 opens the sequence and comes back as its very last pair, there followed by
            // Text36 instead of Text37. The two pairs bracket everything in between and must stay
            // first and last.
            file.WriteLine(StringTable.Text208());
            file.WriteLine(StringTable.Text37());

            //基本コード
            file.WriteLine(StringTable.Text209());
            file.WriteLine(StringTable.Text38());
            // In this first stretch the separator Text217 trails each block. From the
            // globalltscale value onward it leads each block instead, and the switch keeps exactly
            // one separator between neighbouring blocks.
            file.WriteLine(StringTable.Text217());

            //角度
            file.WriteLine(StringTable.Text56());
            // Text218 is the middle entry between Text56 and Text219. The next Text218 block, for
            // Text82, ends in Text225 instead, so a shared middle entry does not tie blocks
            // together.
            file.WriteLine(StringTable.Text218());
            file.WriteLine(StringTable.Text219());
            file.WriteLine(StringTable.Text217());

            //12時方向
            file.WriteLine(StringTable.Text220());
            // Text221 becomes the most common second entry. Its block ends here in Text222, which
            // is written nowhere else.
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text222());
            file.WriteLine(StringTable.Text217());

            //角度方向
            file.WriteLine(StringTable.Text78());
            // Text223 and Text224 appear only in this block, so changing either affects nothing
            // else in the output.
            file.WriteLine(StringTable.Text223());
            file.WriteLine(StringTable.Text224());
            file.WriteLine(StringTable.Text217());

            //数値のタイプ
            file.WriteLine(StringTable.Text82());
            file.WriteLine(StringTable.Text218());
            file.WriteLine(StringTable.Text225());
            file.WriteLine(StringTable.Text217());

            //挿入単位
            file.WriteLine(StringTable.Text80());
            // This block has eight lines instead of four. After the first entry Text80 come three
            // pairs, opened by Text226, Text228 and Text229 in that order, each followed here by
            // Text227, and then the separator. The same seven-entry shape with the same three
            // openers recurs many times below, so a change to Text226, Text228 or Text229 reaches
            // every such block.
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text217());

            //最大範囲 右上座標
            file.WriteLine(StringTable.Text57());
            // The same seven-entry shape, but the first two value slots hold Text230 and Text231
            // instead of Text227, while the third keeps Text227.
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text230());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text231());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text217());

            //最小範囲 左下座標
            file.WriteLine(StringTable.Text58());
            // Mirrors the previous block slot for slot. Only the first entry and the first two
            // values differ (Text232, Text233), and the final slot is again Text227.
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text232());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text233());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text217());

            //最大視界
            file.WriteLine(StringTable.Text234());
            // Only two pairs follow the first entry here, opened by Text226 and Text228 with
            // Text227 values, so this block is two lines shorter than the seven-entry ones. The
            // separator still closes it.
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text217());

            //視点
            file.WriteLine(StringTable.Text235());
            // Another two-pair block, this time with its own values Text236 and Text237, which are
            // used only here.
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text236());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text237());
            file.WriteLine(StringTable.Text217());

            //ターゲット
            file.WriteLine(StringTable.Text238());
            // From this point, most blocks take the four-line form with Text221 as second entry,
            // usually ending in Text239 or Text241.
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());
            file.WriteLine(StringTable.Text217());

            //方向
            file.WriteLine(StringTable.Text240());
            // Text240 and Text242 each pair Text221 with Text241, while the two blocks after them
            // end in Text239. Only the first entry and the last entry differ from block to block.
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text241());
            file.WriteLine(StringTable.Text217());

            //視界
            file.WriteLine(StringTable.Text242());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text241());
            file.WriteLine(StringTable.Text217());

            //視界
            file.WriteLine(StringTable.Text243());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());
            file.WriteLine(StringTable.Text217());

            //視界
            file.WriteLine(StringTable.Text244());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());
            file.WriteLine(StringTable.Text217());

            //線種尺度
            file.WriteLine(StringTable.Text84());
            // Text245 is the other frequent second entry. Here it is followed by a computed value
            // instead of a table entry.
            file.WriteLine(StringTable.Text245());
            // Only an exact zero is replaced. A negative value passes through unchanged, and so
            // does NaN, because it never compares equal to 0.
            if (ObjLib.ActiveDocHost.globalltscale == 0d)
            {
                // This writes back to the shared ActiveDocHost member. The stored scale therefore
                // changes from 0 to 1 for any code that reads it after saving, not only in the
                // text produced here.
                ObjLib.ActiveDocHost.globalltscale = 1d;
            }
            // Parameterless double.ToString() formats with the current culture, so the raw text
            // depends on the machine's settings. Strings.Replace then puts Text96 in place of
            // every occurrence of Text97: start 1 keeps the whole string, count -1 sets no limit,
            // and Binary compares ordinally. For example, a stored 0 becomes 1 above, formats as
            // "1", and passes through unchanged unless Text97 occurs in it.
            file.WriteLine(Strings.Replace(ObjLib.ActiveDocHost.globalltscale.ToString(), StringTable.Text97(), StringTable.Text96(), 1, -1, CompareMethod.Binary));

            //寸法ﾃｷｽﾄ高さ
            file.WriteLine(StringTable.Text217());
            // From here the separator leads each block. This first leading one also closes the
            // scale value above, so the boundary between the two styles still has exactly one
            // separator.
            file.WriteLine(StringTable.Text62());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text241());

            //寸法ﾃｷｽﾄ高さ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text74());
            // Text245 blocks end in a range of values: Text246 here, and Text248, Text258 or
            // Text227 in later ones. Which value follows which first entry is fixed only by the
            // order of these calls.
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text246());

            //寸法しきい値
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text247());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text248());

            //角度整定数
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text75());
            // Text249 appears nowhere else as a second entry. Its value Text51 is reused once more
            // near the end, after Text209.
            file.WriteLine(StringTable.Text249());
            file.WriteLine(StringTable.Text51());

            //複合整定数
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text69());
            // Text250 and its value Text24 are both used only in this block.
            file.WriteLine(StringTable.Text250());
            file.WriteLine(StringTable.Text24());

            //複合整定単位
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text68());
            // Text251 opens this block with value Text16. It opens three more consecutive blocks
            // further down, each ending in Text4, and those are all of its uses.
            file.WriteLine(StringTable.Text251());
            file.WriteLine(StringTable.Text16());

            //矢印整定数
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text65());
            // Text252 is paired with Text253 here and reappears near the end ahead of Text241, so
            // editing it changes two blocks.
            file.WriteLine(StringTable.Text252());
            file.WriteLine(StringTable.Text253());

            //寸法整定単位
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text66());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text248());

            //寸法精度
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text254());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法余白
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text255());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text248());

            //寸法ｵﾌｾｯﾄの基準線の切れ目
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text256());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text246());

            //寸法バラツキ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text257());
            file.WriteLine(StringTable.Text245());
            // Text258 closes this block and one later Text245 block (Text301), and nowhere else.
            file.WriteLine(StringTable.Text258());

            //寸法ﾃｷｽﾄ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text259());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text260());

            //寸法ﾃｷｽﾄ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text261());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //寸法ﾃｷｽﾄ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text262());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //寸法矢印 0番目
            file.WriteLine(StringTable.Text217());
            // The three blocks from here share Text245 as second entry. Only the first carries a
            // distinct value, Text264, while the next two carry Text227.
            file.WriteLine(StringTable.Text263());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text264());

            //寸法矢印 1番目
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text265());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //寸法矢印 2番目
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text266());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //寸法矢印の長さ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text267());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text246());

            //寸法矢印の長さ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text268());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text246());

            //寸法引き出し線の長さ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text269());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //寸法線の色
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text270());
            // Text221 followed by Text239 is the tail of this block and of a long string of
            // neighbours. Those neighbours differ only in their first entry, so their relative
            // order is the only thing distinguishing them in the output.
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法引出線の色
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text271());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法文字の色
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text272());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法線の色
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text273());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法線の色
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text274());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法線の色
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text275());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法線の線種
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text276());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text241());

            //寸法引出線の線種
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text277());
            file.WriteLine(StringTable.Text221());
            // Text278 ends this block and two later ones (Text306 and Text365), each time after
            // Text221.
            file.WriteLine(StringTable.Text278());

            //寸法線幅
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text279());
            // Text218 followed by Text4 is a recurring tail that closes many later blocks, so a
            // change to Text4 alters all of them together.
            file.WriteLine(StringTable.Text218());
            file.WriteLine(StringTable.Text4());

            //寸法引出線の線の太さ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text280());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text241());

            //寸法引出線の太さ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text281());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text241());

            //原点を超えて引き出した長さ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text282());
            file.WriteLine(StringTable.Text218());
            file.WriteLine(StringTable.Text4());

            //原点を超えて引き出した長さ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text283());
            file.WriteLine(StringTable.Text218());
            file.WriteLine(StringTable.Text4());

            //寸法引出線の色
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text284());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //整定外区関数引出線の線の太さ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text285());
            file.WriteLine(StringTable.Text221());
            // Text286 is the last entry after Text221 here and in three later blocks (Text314,
            // Text321, Text409).
            file.WriteLine(StringTable.Text286());

            //整定外区関数引出線10ｍ㎜あたりの長さ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text287());
            file.WriteLine(StringTable.Text245());
            // Text288 is written only here, after Text245.
            file.WriteLine(StringTable.Text288());

            //寸法文字ｽﾀｲﾙﾃｰﾌﾞﾙの方向
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text289());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text248());

            //引出線の線の太さ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text290());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text241());

            //引出線の線の太さ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text291());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //引出線の色
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text292());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法線の色
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text293());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法線の色
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text294());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法線の色
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text295());
            file.WriteLine(StringTable.Text218());
            file.WriteLine(StringTable.Text4());

            //寸法線の線種
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text296());
            file.WriteLine(StringTable.Text218());
            file.WriteLine(StringTable.Text4());

            //矢印ﾌﾞﾛｯｸの名前
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text73());
            // Text209 appears as a second entry here, with Text189 as the value. Text209 also
            // opened the first block, so one table entry serves two different positions.
            file.WriteLine(StringTable.Text209());
            file.WriteLine(StringTable.Text189());

            //引出線の線の太さ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text297());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法線の色
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text298());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //引出線の色
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text299());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法ﾌｪｲﾄﾞ係数
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text300());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text248());

            //線種尺度
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text301());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text258());

            //色の寸法ﾌｪｲﾄﾞ係数
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text302());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text303());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text304());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text305());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text306());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text278());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text307());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text308());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text309());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text310());
            file.WriteLine(StringTable.Text221());
            // Text311 ends this block and several later ones, always after Text221 or Text432,
            // never after Text245.
            file.WriteLine(StringTable.Text311());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text312());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text311());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text313());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text311());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text314());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text286());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text315());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text316());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text317());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text318());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text319());
            file.WriteLine(StringTable.Text221());
            // Text320 is used only in this block.
            file.WriteLine(StringTable.Text320());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text321());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text286());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text322());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text323());
            file.WriteLine(StringTable.Text218());
            file.WriteLine(StringTable.Text4());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text324());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text311());

            //寸法矢印の原点 32,33
            file.WriteLine(StringTable.Text217());
            // Two four-line blocks are written back to back, with first entries Text325 and
            // Text327. Both end in Text221 then Text326, and Text326 appears nowhere else.
            file.WriteLine(StringTable.Text325());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text326());
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text327());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text326());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text328());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法線の短縮線
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text329());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text248());

            //直径寸法の表示
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text330());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法矢印ﾌｨｯﾄ回数
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text331());
            file.WriteLine(StringTable.Text245());
            // Text332 is the value only here.
            file.WriteLine(StringTable.Text332());

            //寸法文字起動位置
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text333());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法文字配置方向
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text334());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法文字配置方向
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text335());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法文字配置方向
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text336());
            // These three consecutive Text251 blocks all end in Text4. The same first-to-last
            // pattern as the Text218/Text4 tail appears, but with a different middle entry.
            file.WriteLine(StringTable.Text251());
            file.WriteLine(StringTable.Text4());

            //寸法文字配置方向
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text337());
            file.WriteLine(StringTable.Text251());
            file.WriteLine(StringTable.Text4());

            //寸法文字配置方向
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text338());
            file.WriteLine(StringTable.Text251());
            file.WriteLine(StringTable.Text4());

            //寸法文字配置方向
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text76());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text311());

            //寸法文字配置方向
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text77());
            file.WriteLine(StringTable.Text221());
            // Text339 closes this block and one later Text221 block (Text81), and nowhere else.
            file.WriteLine(StringTable.Text339());

            //寸法線の引出線回転角度
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text340());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text248());

            //寸法引出線の回転角度
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text341());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //寸法文字の配置方向
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text63());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //方向による寸法数値の傾斜
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text64());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法数値に使用する一意のﾊﾝﾄﾞﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text342());
            // The value Text96 is the same entry used as the replacement string when the
            // globalltscale text is written. Changing it alters both outputs.
            file.WriteLine(StringTable.Text218());
            file.WriteLine(StringTable.Text96());

            //複合数の丸回数
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text343());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //公差代替値
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text344());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //複合数値の累積単位
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text345());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //寸法文字の高さを修正
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text346());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //公差代替値
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text347());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //公差より下の寸法単位の丸め
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text348());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //公差より下の寸法単位の丸め
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text349());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //公差より下の寸法単位の丸め
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text350());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //寸法小数点記号
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text351());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法線の先端記号
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text89());
            file.WriteLine(StringTable.Text245());
            // Text352 and the following values Text353 to Text358 each appear once, all after
            // Text245.
            file.WriteLine(StringTable.Text352());

            //時計回り・反時計回り指定
            file.WriteLine(StringTable.Text217());
            // Two blocks, Text90 and Text91, sit under one label with the separator between them.
            // Their values Text353 and Text354 are unique to them.
            file.WriteLine(StringTable.Text90());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text353());
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text91());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text354());

            //休息文字起動位置
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text92());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text355());

            //高さを超えて引き出した長さ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text93());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text356());

            //寸法線の基準線の間隔
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text357());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text358());

            //固定長の引き出し線の長さ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text359());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text241());

            //寸法文字左右位置
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text60());
            // Text360 is a second entry only in this block, ahead of Text227.
            file.WriteLine(StringTable.Text360());
            file.WriteLine(StringTable.Text227());

            //寸法線の位置
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text61());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法線の位置
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text85());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //高さ位置を指数で調整
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text86());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //寸法文字へのﾉｯﾄﾞ接続ﾌﾗｸﾞの配置
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text361());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //先導中心７線を寸法線に描く
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text362());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //固定寸法引き出し線を使用
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text363());
            file.WriteLine(StringTable.Text221());
            // Text364 closes this block, the block right after the literal below, and the four
            // blocks after that. Each time it follows Text221.
            file.WriteLine(StringTable.Text364());

            //寸法矢印ﾌｨｯﾄ指示
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text365());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text278());

            //連続寸法定数
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text59());
            // Text366 takes the second-entry slot, and the value that follows is not a table entry
            // but the formatted literal on the next line.
            file.WriteLine(StringTable.Text366());

            // long.ToString(format) applies the format string held by Text169 to a fixed literal,
            // using the current culture for any culture-sensitive parts. No document state feeds
            // into it, so every call writes the same line for a given table and culture.
            file.WriteLine(67990054321L.ToString(StringTable.Text169()));
            // The separator after the literal opens the next block as usual, so the literal counts
            // as the value of the Text59 block.
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text367());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text364());

            //寸法ｽﾀｲﾙﾃﾞｨﾌﾟﾊﾞｰに使用する一意のﾊﾝﾄﾞﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text368());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text364());

            //寸法ｽﾀｲﾙﾃﾞｨﾌﾟﾊﾞｰに使用する一意のﾊﾝﾄﾞﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text369());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text364());

            //寸法ｽﾀｲﾙﾃﾞｨﾌﾟﾊﾞｰに使用する一意のﾊﾝﾄﾞﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text370());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text364());

            //寸法ｽﾀｲﾙﾃﾞｨﾌﾟﾊﾞｰに使用する一意のﾊﾝﾄﾞﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text371());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text364());

            //寸法ｽﾀｲﾙﾃﾞｨﾌﾟﾊﾞｰに使用する一意のﾊﾝﾄﾞﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text372());
            // Text209 followed by Text4 forms a short tail that appears among the seven-entry
            // blocks of this stretch. These blocks stay four lines long and do not take the
            // Text226/Text228/Text229 shape.
            file.WriteLine(StringTable.Text209());
            file.WriteLine(StringTable.Text4());

            //寸法ｽﾀｲﾙﾃﾞｨﾌﾟﾊﾞｰに使用する一意のﾊﾝﾄﾞﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text373());
            file.WriteLine(StringTable.Text209());
            file.WriteLine(StringTable.Text4());

            //寸法ｽﾀｲﾙﾃﾞｨﾌﾟﾊﾞｰに使用する一意のﾊﾝﾄﾞﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text374());
            // The seven-entry shape returns, always with Text226, Text228 and Text229 in that
            // order. All three values here are Text227.
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text375());
            file.WriteLine(StringTable.Text226());
            // In this block the first value slot holds Text248 instead of Text227. The next block
            // moves Text248 to the second slot, so each position carries its own value.
            file.WriteLine(StringTable.Text248());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());

            //寸法ｽﾀｲﾙﾃﾞｨﾌﾟﾊﾞｰに使用する一意のﾊﾝﾄﾞﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text376());
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text228());
            // Text248 sits in the middle slot, after Text228. The last slot is still Text227.
            file.WriteLine(StringTable.Text248());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());

            //寸法ｽﾀｲﾙﾃﾞｨﾌﾟﾊﾞｰに使用する一意のﾊﾝﾄﾞﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text377());
            file.WriteLine(StringTable.Text209());
            file.WriteLine(StringTable.Text4());

            //GUIであること
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text378());
            // A Text221/Text239 block interrupts the run of seven-entry blocks and keeps the
            // four-line form.
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法ｽﾀｲﾙﾃﾞｨﾌﾟﾊﾞｰに使用する一意のﾊﾝﾄﾞﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text379());
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());

            //後方へのｵﾌｾｯﾄ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text380());
            // Blocks Text380 to Text384 all use the seven-entry shape with Text227 in every value
            // slot. Only the first entry tells them apart.
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());

            //寸法ｽﾀｲﾙﾃﾞｨﾌﾟﾊﾞｰに使用する一意のﾊﾝﾄﾞﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text381());
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());

            //後方へのｵﾌｾｯﾄ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text382());
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());

            //後方へのｵﾌｾｯﾄ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text383());
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());

            //後方へのｵﾌｾｯﾄ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text384());
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());

            //寸法ｽﾀｲﾙﾃﾞｨﾌﾟﾊﾞｰに使用する一意のﾊﾝﾄﾞﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text385());
            file.WriteLine(StringTable.Text209());
            file.WriteLine(StringTable.Text4());

            //GUIであること
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text386());
            file.WriteLine(StringTable.Text209());
            file.WriteLine(StringTable.Text4());

            //寸法ｽﾀｲﾙﾃﾞｨﾌﾟﾊﾞｰに使用する一意のﾊﾝﾄﾞﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text387());
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());

            //寸法ｽﾀｲﾙﾃﾞｨﾌﾟﾊﾞｰに使用する一意のﾊﾝﾄﾞﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text388());
            file.WriteLine(StringTable.Text226());
            // This block and the next repeat the pattern of the earlier Text375/Text376 pair, with
            // Text248 first in the first value slot and then in the second.
            file.WriteLine(StringTable.Text248());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());

            //寸法ｽﾀｲﾙﾃﾞｨﾌﾟﾊﾞｰに使用する一意のﾊﾝﾄﾞﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text389());
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text248());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());

            //寸法ｽﾀｲﾙﾃﾞｨﾌﾟﾊﾞｰに使用する一意のﾊﾝﾄﾞﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text390());
            file.WriteLine(StringTable.Text209());
            file.WriteLine(StringTable.Text4());

            //遅延ﾚﾝﾀﾞ－
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text391());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法文字位置を高さで調整
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text392());
            // Six consecutive seven-entry blocks follow, with first entries Text392 through
            // Text397 and Text227 in every value slot.
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());

            //寸法文字位置を高さで調整
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text393());
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());

            //寸法文字位置を高さで調整
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text394());
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());

            //寸法文字位置を高さで調整
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text395());
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());

            //寸法文字位置を高さで調整
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text396());
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());

            //寸法文字位置を高さで調整
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text397());
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());

            //共有ｽﾀｲﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text398());
            // The first entries run Text398 to Text413 in order, each used once. The tails shift
            // from Text221/Text239 to Text245/Text227 and back to Text221 with varied values.
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //共有ｽﾀｲﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text399());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //共有ｽﾀｲﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text400());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //共有ｽﾀｲﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text401());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //共有ｽﾀｲﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text402());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //共有ｽﾀｲﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text403());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //共有ｽﾀｲﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text404());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //共有ｽﾀｲﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text405());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //共有ｽﾀｲﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text406());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //共有ｽﾀｲﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text407());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //共有ｽﾀｲﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text408());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text241());

            //共有ｽﾀｲﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text409());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text286());

            //共有ｽﾀｲﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text410());
            file.WriteLine(StringTable.Text221());
            // Text411 is used as a value only here.
            file.WriteLine(StringTable.Text411());

            //共有ｽﾀｲﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text412());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text241());

            //共有ｽﾀｲﾙ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text413());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text414());

            //寸法矢印ﾌﾞﾛｯｸ名 32,33
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text415());
            // The seven-entry shape again, with all three values Text227.
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());

            //矢印ﾌﾞﾛｯｸ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text416());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //矢印ﾌﾞﾛｯｸ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text417());
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());

            //寸法矢印名
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text418());
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text229());
            file.WriteLine(StringTable.Text227());

            //寸法矢印名
            file.WriteLine(StringTable.Text217());
            // This block stops after the Text226 and Text228 pairs, so it writes five entries
            // instead of seven. The next separator follows straight after.
            file.WriteLine(StringTable.Text419());
            file.WriteLine(StringTable.Text226());
            file.WriteLine(StringTable.Text227());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text227());

            //寸法矢印名
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text420());
            file.WriteLine(StringTable.Text226());
            // Another two-pair block, with values Text421 and Text422, neither of which is written
            // anywhere else.
            file.WriteLine(StringTable.Text421());
            file.WriteLine(StringTable.Text228());
            file.WriteLine(StringTable.Text422());

            //寸法矢印の原点
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text423());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法矢印の原点
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text424());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text241());

            //寸法矢印の原点
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text87());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //寸法矢印の原点
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text88());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text241());

            //寸法矢印の原点
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text425());
            file.WriteLine(StringTable.Text221());
            // Text426 is used only here.
            file.WriteLine(StringTable.Text426());

            //寸法矢印名
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text72());
            file.WriteLine(StringTable.Text209());
            file.WriteLine(StringTable.Text51());

            //寸法矢印名
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text70());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text239());

            //スタイル名 & 原点上端からの文字をｼﾞｵﾒﾄﾘ幅を含めた文字列高さで配置する
            file.WriteLine(StringTable.Text217());
            // Two four-line blocks share one label: Text71/Text245/Text427, then
            // Text428/Text221/Text241.
            file.WriteLine(StringTable.Text71());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text427());
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text428());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text241());

            //原点上端からの文字をｼﾞｵﾒﾄﾘ幅を含めた文字列高さで配置する
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text94());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text241());
            file.WriteLine(StringTable.Text217());
            // Text67 is followed by Text429 and Text430, and both occur only in this block.
            file.WriteLine(StringTable.Text67());
            file.WriteLine(StringTable.Text429());
            file.WriteLine(StringTable.Text430());

            //寸法文字の水平方向位置調整ファクタ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text431());
            // From here Text432 joins the set of second entries and appears in many of the
            // remaining blocks, usually before Text239 or Text241.
            file.WriteLine(StringTable.Text432());
            file.WriteLine(StringTable.Text239());

            //寸法文字の水平方向位置調整ファクタ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text433());
            file.WriteLine(StringTable.Text432());
            file.WriteLine(StringTable.Text239());

            //寸法文字の水平方向位置調整ファクタ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text83());
            // Text434 is another second entry used only in this closing stretch. It is followed by
            // Text239 or Text241.
            file.WriteLine(StringTable.Text434());
            file.WriteLine(StringTable.Text239());

            //寸法文字の水平方向位置調整ファクタ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text81());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text339());

            //引出線型(ルートポリライン、左引出線、右引出線)
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text435());
            file.WriteLine(StringTable.Text218());
            file.WriteLine(StringTable.Text4());

            //線型の線の太さ(ルート)
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text436());
            file.WriteLine(StringTable.Text218());
            file.WriteLine(StringTable.Text4());

            //線型の線の太さ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text437());
            file.WriteLine(StringTable.Text434());
            file.WriteLine(StringTable.Text241());

            //線型の線種(ルート)
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text438());
            // Text439 is a second entry only in this block.
            file.WriteLine(StringTable.Text439());
            file.WriteLine(StringTable.Text239());

            //線型の線種(左引出線)
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text440());
            file.WriteLine(StringTable.Text434());
            file.WriteLine(StringTable.Text241());

            //線型の線の太さ(右引出線)
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text441());
            // Text209 comes back as a second entry. Its values here and in the next block, Text442
            // and Text444, each occur only once.
            file.WriteLine(StringTable.Text209());
            file.WriteLine(StringTable.Text442());

            //線型の線の太さ(左引出線)
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text443());
            file.WriteLine(StringTable.Text209());
            file.WriteLine(StringTable.Text444());

            //記述文字
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text79());
            file.WriteLine(StringTable.Text434());
            file.WriteLine(StringTable.Text241());

            //整定外区関数の記述文字の高さ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text445());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //整定外区関数の記述文字の幅
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text446());
            file.WriteLine(StringTable.Text434());
            file.WriteLine(StringTable.Text239());

            //整定外区関数の記述文字の幅
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text447());
            file.WriteLine(StringTable.Text432());
            // Text448 is the value only here.
            file.WriteLine(StringTable.Text448());

            //整定外区関数の記述文字の角度
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text449());
            file.WriteLine(StringTable.Text432());
            file.WriteLine(StringTable.Text239());

            //整定外区関数の記述文字の角度
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text450());
            file.WriteLine(StringTable.Text432());
            file.WriteLine(StringTable.Text241());

            //整定外区関数の記述文字の角度
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text451());
            file.WriteLine(StringTable.Text434());
            file.WriteLine(StringTable.Text239());

            //１次引出線を強制的に線描するか
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text452());
            file.WriteLine(StringTable.Text432());
            file.WriteLine(StringTable.Text239());

            //線型の設定
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text453());
            file.WriteLine(StringTable.Text221());
            // Text454 ends this block and the later Text457 block, and both put Text221 before it.
            file.WriteLine(StringTable.Text454());

            //整定外区関数の記述文字の角度
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text455());
            file.WriteLine(StringTable.Text432());
            file.WriteLine(StringTable.Text239());

            //引出線型
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text456());
            file.WriteLine(StringTable.Text432());
            file.WriteLine(StringTable.Text239());

            //引出線型
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text457());
            file.WriteLine(StringTable.Text221());
            file.WriteLine(StringTable.Text454());

            //線型の線の太さ(ルート)
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text458());
            file.WriteLine(StringTable.Text432());
            file.WriteLine(StringTable.Text311());

            //LocalView
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text459());
            file.WriteLine(StringTable.Text218());
            file.WriteLine(StringTable.Text4());

            //寸法文字連結
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text460());
            file.WriteLine(StringTable.Text434());
            file.WriteLine(StringTable.Text239());

            //包含1点目
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text461());
            file.WriteLine(StringTable.Text245());
            // The blocks from Text461 to Text475 all use Text245 as second entry. Text465 appears
            // as a value twice, and Text474 is shared by the last two.
            file.WriteLine(StringTable.Text462());

            //包含1点目
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text463());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //包含2点目
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text464());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text465());

            //包含2点目
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text466());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text467());

            //包含3点目
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text468());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text465());

            //包含3点目
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text469());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text470());

            //包含4点目
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text471());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text472());

            //包含4点目
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text473());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text474());

            //引出線型外に含有点
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text475());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text474());

            //引出線型外に含有点
            file.WriteLine(StringTable.Text217());
            // Text477 is written before Text476 in the next block. The output follows the order of
            // the calls, not the numbering of the table entries.
            file.WriteLine(StringTable.Text477());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //関数の表示
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text476());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //Newtext上パディング
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text478());
            file.WriteLine(StringTable.Text221());
            // Text479 is written only here, after Text221.
            file.WriteLine(StringTable.Text479());

            //ｼﾞｵﾒﾄﾘ幅含む文字列寸法の有無
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text480());
            file.WriteLine(StringTable.Text432());
            file.WriteLine(StringTable.Text241());

            //Newtext下パディング
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text481());
            file.WriteLine(StringTable.Text245());
            // Text482 and Text484 are values used only in these two padding blocks.
            file.WriteLine(StringTable.Text482());

            //Newtext左(右)パディング
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text483());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text484());

            //Newtext左(右)パディング
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text485());
            file.WriteLine(StringTable.Text245());
            file.WriteLine(StringTable.Text227());

            //数値配置
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text486());
            file.WriteLine(StringTable.Text221());
            // Text487 is the value only here.
            file.WriteLine(StringTable.Text487());

            //角度記述文字の高さ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text488());
            file.WriteLine(StringTable.Text432());
            file.WriteLine(StringTable.Text241());

            //角度記述文字の幅
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text489());
            file.WriteLine(StringTable.Text432());
            file.WriteLine(StringTable.Text241());

            //角度記述文字の角度
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text490());
            file.WriteLine(StringTable.Text432());
            file.WriteLine(StringTable.Text239());

            //角度記述文字の角度
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text491());
            file.WriteLine(StringTable.Text432());
            file.WriteLine(StringTable.Text241());

            //角度記述文字の角度
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text492());
            file.WriteLine(StringTable.Text432());
            file.WriteLine(StringTable.Text311());

            //中央線型描線要求ﾌﾗｸﾞ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text493());
            file.WriteLine(StringTable.Text432());
            file.WriteLine(StringTable.Text239());

            //中央線型描線要求ﾌﾗｸﾞ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text494());
            file.WriteLine(StringTable.Text434());
            file.WriteLine(StringTable.Text241());

            //寸法ｴｺｰ視覚化ﾌﾗｸﾞ
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text495());
            // Text252 is a second entry again, as in the early Text65 block, here before Text241.
            file.WriteLine(StringTable.Text252());
            file.WriteLine(StringTable.Text241());

            //配置文字
            file.WriteLine(StringTable.Text217());
            file.WriteLine(StringTable.Text496());
            file.WriteLine(StringTable.Text245());
            // This is the last value of the sequence. No separator follows, and the closing pair
            // comes directly after it.
            file.WriteLine(StringTable.Text227());
            // The closing pair reuses the opening Text208 but is followed by Text36 instead of
            // Text37. Anything the caller writes afterwards falls outside the span these two pairs
            // enclose.
            file.WriteLine(StringTable.Text208());
            file.WriteLine(StringTable.Text36());
        }
    }
}
