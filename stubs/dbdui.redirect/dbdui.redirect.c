/* Stand-in for the DBD catalogue UI library dbdui.redirect.dll (the local STLB-BauZ "DBD-XML server")
   that 047 calls through GetProductList and ProcessXML. The catalogue program cannot be had, so this
   plain stand-in keeps one framework contract and one position list in memory and answers the BauZ
   requests from a data file beside the library, dbdui.redirect.xml:
     <ProductList><Product GUID="" Type="" Caption="" VersM="" VersY="" Icon=""/>...</ProductList>
     <Edit UserAbort="No|Yes"/>           what the user does in the catalogue's editor
     <RahmenLV>...</RahmenLV>             the catalogue's string of a new framework contract
     <LBs><LB Number="" Caption=""/>...</LBs>
     <Positions><Item>...</Item>...</Positions>   positions the user picks for a new list
     <Text StLNo="">...</Text>            the text of a catalogue number
   The data file is read on every call. Strings come and go as UTF-8 char* (the callers declare them so); returned strings are malloc'd. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define NS "http://www.dbd.de/ProcessXML-BauZ"

static char *data, *lv_number, *lv_name, *lv_string, *items;
static int item_count;

static char *dup_n(const char *s, size_t n) { char *r = malloc(n + 1); memcpy(r, s, n); r[n] = 0; return r; }
static char *dup(const char *s) { return dup_n(s, strlen(s)); }

static char *cat(char *a, const char *b)
{
    size_t la = a ? strlen(a) : 0, lb = strlen(b);
    char *r = realloc(a, la + lb + 1);
    memcpy(r + la, b, lb + 1);
    return r;
}

static void set(char **field, char *value) { free(*field); *field = value; }

/* Read anew on every call, so a run may change what the catalogue answers. */
static void load_data(void)
{
    Dl_info info;
    char path[4096];
    free(data);
    dladdr((void *)load_data, &info);
    snprintf(path, sizeof path, "%s", info.dli_fname);
    char *slash = strrchr(path, '/');
    snprintf(slash ? slash + 1 : path, sizeof path - (slash ? slash + 1 - path : 0), "dbdui.redirect.xml");
    FILE *f = fopen(path, "rb");
    if (!f) { data = dup(""); return; }
    fseek(f, 0, SEEK_END);
    long n = ftell(f);
    fseek(f, 0, SEEK_SET);
    data = malloc(n + 1);
    data[fread(data, 1, n, f)] = 0;
    fclose(f);
}

/* Content between <tag ...> and </tag> in s, or NULL. */
static char *inner(const char *s, const char *tag)
{
    char open[64], close[64];
    snprintf(open, sizeof open, "<%s", tag);
    snprintf(close, sizeof close, "</%s>", tag);
    for (const char *p = s; (p = strstr(p, open)); p++) {
        char c = p[strlen(open)];
        if (c != '>' && c != ' ') continue;
        const char *start = strchr(p, '>') + 1, *end = strstr(start, close);
        return end ? dup_n(start, end - start) : NULL;
    }
    return NULL;
}

/* Value of attribute name inside the element that starts at p. */
static char *attr(const char *p, const char *name)
{
    char key[64];
    const char *end = strchr(p, '>');
    snprintf(key, sizeof key, " %s=\"", name);
    const char *a = strstr(p, key);
    if (!a || (end && a > end)) return dup("");
    a += strlen(key);
    return dup_n(a, strchr(a, '"') - a);
}

static int has(const char *s, const char *verb) { return strstr(s, verb) != NULL; }

static char *status(const char *code, const char *message, const char *abort, const char *body)
{
    char head[1024];
    snprintf(head, sizeof head, "<?xml version=\"1.0\" encoding=\"UTF-8\"?><Response xmlns=\"" NS "\" Status=\"%s\" Message=\"%s\" UserAbort=\"%s\">", code, message, abort);
    return cat(cat(dup(head), body), "</Response>");
}

/* The product list of the given type, with icon paths made absolute (beside this library). */
unsigned char GetProductList(char **product_list, char **product_type)
{
    Dl_info info;
    load_data();
    dladdr((void *)GetProductList, &info);
    char *folder = dup(info.dli_fname);
    char *slash = strrchr(folder, '/');
    if (slash) slash[1] = 0; else folder[0] = 0;
    char *list = dup("<ProductList>"), *all = inner(data, "ProductList");
    for (char *p = all ? all : ""; (p = strstr(p, "<Product ")); p++) {
        char *type = attr(p, "Type");
        if (!*product_type || !**product_type || strcmp(type, *product_type) == 0) {
            const char *names[] = { "GUID", "Type", "Caption", "VersM", "VersY" };
            list = cat(list, "<Product");
            for (int i = 0; i < 5; i++) {
                char *v = attr(p, names[i]);
                list = cat(cat(cat(cat(cat(list, " "), names[i]), "=\""), v), "\"");
                free(v);
            }
            char *icon = attr(p, "Icon");
            list = cat(cat(cat(cat(list, " Icon=\""), icon[0] == '/' ? "" : folder), icon), "\"/>");
            free(icon);
        }
        free(type);
    }
    free(all);
    free(folder);
    set(product_list, cat(list, "</ProductList>"));
    return 0;
}

static int known_product(const char *guid)
{
    char key[256];
    snprintf(key, sizeof key, "GUID=\"%s\"", guid);
    return *guid && strstr(data, key) != NULL;
}

static char *edit_answer(void)
{
    const char *e = strstr(data, "<Edit ");
    char *abort = e ? attr(e, "UserAbort") : dup("No");
    char *r = status("0", "", abort, "");
    free(abort);
    return r;
}

static void add_item(const char *stlno, const char *text)
{
    char head[512];
    item_count++;
    snprintf(head, sizeof head, "<Item ID=\"dbd%d\" RNoPart=\"%d\"><Description><StLNo>%s</StLNo><CompleteText><DetailTxt><Text>",
             item_count, item_count, stlno);
    items = cat(cat(cat(items ? items : dup(""), head), text), "</Text></DetailTxt></CompleteText></Description></Item>");
}

unsigned char ProcessXML(char **product_guid, char **request, char **request_data, char **response, char **response_data)
{
    const char *r = *request;
    load_data();
    if (!known_product(*product_guid)) return 1;
    if (has(r, "<RahmenLV_Clear")) {
        set(&lv_number, dup("")); set(&lv_name, dup("")); set(&lv_string, dup(""));
        set(response, status("0", "", "No", ""));
    } else if (has(r, "<RahmenLV_In>")) {
        char *n = inner(r, "RahmenLVNumber"), *m = inner(r, "RahmenLVName"), *s = inner(r, "RahmenLV");
        set(&lv_number, n ? n : dup("")); set(&lv_name, m ? m : dup(""));
        set(&lv_string, s ? s : inner(data, "RahmenLV"));
        set(response, status("0", "", "No", ""));
    } else if (has(r, "<RahmenLV_Edit") || has(r, "<PosList_Edit")) {
        if (has(r, "<PosList_Edit") && !items) {
            char *picked = inner(data, "Positions");
            for (char *p = picked ? picked : ""; (p = strstr(p, "<Item>")); p++) {
                char *body = inner(p, "Item"), *stlno = inner(body, "StLNo"), *text = inner(body, "Text");
                add_item(stlno ? stlno : "", text ? text : "");
                free(body); free(stlno); free(text);
            }
            free(picked);
        }
        set(response, edit_answer());
    } else if (has(r, "<RahmenLV_Out")) {
        char *body = dup("<RahmenLV_Out><RahmenLVNumber>");
        body = cat(cat(cat(cat(cat(cat(cat(body, lv_number ? lv_number : ""), "</RahmenLVNumber><RahmenLVName>"), lv_name ? lv_name : ""),
                   "</RahmenLVName><RahmenLV>"), lv_string ? lv_string : ""), "</RahmenLV>"), "</RahmenLV_Out>");
        set(response, status("0", "", "No", body));
        free(body);
    } else if (has(r, "<RahmenLV_GetLBs")) {
        char *lbs = inner(data, "LBs");
        char *body = cat(cat(dup("<RahmenLV_GetLBs>"), lbs ? lbs : ""), "</RahmenLV_GetLBs>");
        set(response, status("0", "", "No", body));
        free(lbs); free(body);
    } else if (has(r, "<PosList_Clear")) {
        set(&items, NULL);
        item_count = 0;
        set(response, status("0", "", "No", ""));
    } else if (has(r, "<PosList_GAEBIn")) {
        for (const char *p = *request_data; (p = strstr(p, "<StLNo>")); p++) {
            char *stlno = inner(p, "StLNo"), key[256];
            snprintf(key, sizeof key, "<Text StLNo=\"%s\">", stlno);
            const char *t = strstr(data, key);
            if (!t) {
                char message[300];
                snprintf(message, sizeof message, "Unbekannte Nummer %s", stlno);
                set(response, status("1", message, "No", ""));
                free(stlno);
                return 0;
            }
            char *text = inner(t, "Text");
            add_item(stlno, text);
            free(stlno); free(text);
        }
        set(response, status("0", "", "No", ""));
    } else if (has(r, "<PosList_GAEBOut")) {
        set(response_data, cat(cat(dup("<GAEB xmlns=\"http://www.gaeb.de/GAEB_DA_XML/200407\"><Award><BoQ><BoQBody><Itemlist>"), items ? items : ""),
                               "</Itemlist></BoQBody></BoQ></Award></GAEB>"));
        set(response, status("0", "", "No", ""));
    } else {
        set(response, status("9", "Unbekannte Anfrage", "No", ""));
    }
    return 0;
}
