/*
 * Stand-in for the INI profile functions of Windows' kernel32.dll, which can't be had here:
 * WritePrivateProfileStringA, GetPrivateProfileStringA, GetPrivateProfileSectionA and
 * GetPrivateProfileSectionNamesA, the four that Util/Ini/SafeNativeMethods.vb reaches.
 * Built as libkernel32.so. Every call reads or rewrites the file itself; nothing is cached.
 * Section and key names match ignoring (ASCII) case. Under Mono the strings arrive as UTF-8,
 * so the counts returned are in characters.
 * A VB Declare passes each String by reference: Mono hands it over in a writable buffer and,
 * after the call, reads back as many bytes as the string had characters. Where that count would
 * cut a character of an input in two, the read-back fails, so each input is ended at its last
 * whole character within that count (legible_tras_la_llamada). The caller's own strings keep
 * their values: SafeNativeMethods passes copies.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

typedef struct {
    char **lineas;
    int total;
} Fichero;

static char *recortar(char *texto)
{
    char *fin;
    while (isspace((unsigned char)*texto))
        texto++;
    fin = texto + strlen(texto);
    while (fin > texto && isspace((unsigned char)fin[-1]))
        *--fin = '\0';
    return texto;
}

static void leer(const char *nombre, Fichero *f)
{
    char *linea = NULL;
    size_t capacidad = 0;
    FILE *entrada = fopen(nombre, "r");
    f->lineas = NULL;
    f->total = 0;
    if (entrada == NULL)
        return;
    while (getline(&linea, &capacidad, entrada) != -1) {
        f->lineas = realloc(f->lineas, (f->total + 1) * sizeof(char *));
        f->lineas[f->total++] = strdup(recortar(linea));
    }
    free(linea);
    fclose(entrada);
}

static int escribir(const char *nombre, Fichero *f)
{
    int i;
    FILE *salida = fopen(nombre, "w");
    if (salida == NULL)
        return 0;
    for (i = 0; i < f->total; i++)
        fprintf(salida, "%s\r\n", f->lineas[i]);
    return fclose(salida) == 0;
}

static void liberar(Fichero *f)
{
    int i;
    for (i = 0; i < f->total; i++)
        free(f->lineas[i]);
    free(f->lineas);
}

static int es_seccion(const char *linea)
{
    return linea[0] == '[' && strchr(linea, ']') != NULL;
}

/* Where the trimmed name of a section header (corte ']') or the key of a key=value line
 * (corte '=') starts, and its length; -1 when the line has none. */
static int nombre_de(const char *linea, char corte, const char **inicio)
{
    const char *desde = linea + (corte == ']');
    const char *fin = strchr(desde, corte);
    if (fin == NULL)
        return -1;
    while (desde < fin && isspace((unsigned char)*desde))
        desde++;
    while (fin > desde && isspace((unsigned char)fin[-1]))
        fin--;
    *inicio = desde;
    return (int)(fin - desde);
}

static int mismo_nombre(const char *linea, char corte, const char *nombre)
{
    const char *inicio;
    int largo = nombre_de(linea, corte, &inicio);
    return largo == (int)strlen(nombre) && strncasecmp(inicio, nombre, (size_t)largo) == 0;
}

/* Index of the header of the section, or -1. */
static int buscar_seccion(Fichero *f, const char *seccion)
{
    int i;
    for (i = 0; i < f->total; i++)
        if (es_seccion(f->lineas[i]) && mismo_nombre(f->lineas[i], ']', seccion))
            return i;
    return -1;
}

/* Index of the first line after the section that starts at cabecera. */
static int fin_seccion(Fichero *f, int cabecera)
{
    int i = cabecera + 1;
    while (i < f->total && !es_seccion(f->lineas[i]))
        i++;
    return i;
}

static int buscar_clave(Fichero *f, int cabecera, const char *clave)
{
    int i, fin = fin_seccion(f, cabecera);
    for (i = cabecera + 1; i < fin; i++)
        if (f->lineas[i][0] != ';' && mismo_nombre(f->lineas[i], '=', clave))
            return i;
    return -1;
}

static void quitar(Fichero *f, int desde, int hasta)
{
    int i;
    for (i = desde; i < hasta; i++)
        free(f->lineas[i]);
    memmove(f->lineas + desde, f->lineas + hasta, (f->total - hasta) * sizeof(char *));
    f->total -= hasta - desde;
}

static void insertar(Fichero *f, int posicion, char *linea)
{
    f->lineas = realloc(f->lineas, (f->total + 1) * sizeof(char *));
    memmove(f->lineas + posicion + 1, f->lineas + posicion, (f->total - posicion) * sizeof(char *));
    f->lineas[posicion] = linea;
    f->total++;
}

static char *unir(const char *a, const char *separador, const char *b, const char *cierre)
{
    char *linea = malloc(strlen(a) + strlen(separador) + strlen(b) + strlen(cierre) + 1);
    sprintf(linea, "%s%s%s%s", a, separador, b, cierre);
    return linea;
}

/* Characters, not bytes, in the first bytes of texto: UTF-8 continuation bytes don't count. */
static int caracteres(const char *texto, int bytes)
{
    int i, total = 0;
    for (i = 0; i < bytes; i++)
        if (((unsigned char)texto[i] & 0xC0) != 0x80)
            total++;
    return total;
}

/* Where the character that holds byte posicion starts: before posicion if posicion falls inside
 * a character. */
static int inicio_del_caracter(const char *texto, int posicion)
{
    while (posicion > 0 && ((unsigned char)texto[posicion] & 0xC0) == 0x80)
        posicion--;
    return posicion;
}

static void legible_tras_la_llamada(char *texto)
{
    int leidos, inicio;
    if (texto == NULL)
        return;
    leidos = caracteres(texto, (int)strlen(texto));
    inicio = inicio_del_caracter(texto, leidos);
    memset(texto + inicio, '\0', (size_t)(leidos - inicio));
}

/* Fills buffer with the entries, each NUL-ended, and one more NUL after the last. */
static int copiar_lista(char **entradas, int total, char *buffer, int capacidad)
{
    int i, largo = 0;
    char *lista;
    for (i = 0; i < total; i++)
        largo += (int)strlen(entradas[i]) + 1;
    lista = calloc((size_t)largo + 1, 1);
    largo = 0;
    for (i = 0; i < total; i++) {
        strcpy(lista + largo, entradas[i]);
        largo += (int)strlen(entradas[i]) + 1;
    }
    if (capacidad < 2) {
        largo = 0;
    } else if (largo + 1 > capacidad) {
        largo = inicio_del_caracter(lista, capacidad - 2);
        lista[largo] = '\0';
    }
    if (capacidad > 0) {
        memcpy(buffer, lista, (size_t)largo);
        buffer[largo] = '\0';
        if (largo + 1 < capacidad)
            buffer[largo + 1] = '\0';
    }
    largo = caracteres(lista, largo);
    free(lista);
    return largo;
}

static void legibles_tras_la_llamada(char *a, char *b, char *c, char *d)
{
    legible_tras_la_llamada(a);
    legible_tras_la_llamada(b);
    legible_tras_la_llamada(c);
    legible_tras_la_llamada(d);
}

static int escribir_entrada(const char *seccion, const char *clave, const char *valor,
                            const char *nombre_fichero)
{
    Fichero f;
    int cabecera, linea, resultado;
    char *nueva;
    leer(nombre_fichero, &f);
    cabecera = buscar_seccion(&f, seccion);
    if (clave == NULL) {
        if (cabecera >= 0)
            quitar(&f, cabecera, fin_seccion(&f, cabecera));
    } else if (valor == NULL) {
        if (cabecera >= 0 && (linea = buscar_clave(&f, cabecera, clave)) >= 0)
            quitar(&f, linea, linea + 1);
    } else if (cabecera < 0) {
        insertar(&f, f.total, unir("[", seccion, "]", ""));
        insertar(&f, f.total, unir(clave, "=", valor, ""));
    } else if ((linea = buscar_clave(&f, cabecera, clave)) >= 0) {
        /* The key keeps the spelling it was first written with. */
        *strchr(f.lineas[linea], '=') = '\0';
        nueva = unir(recortar(f.lineas[linea]), "=", valor, "");
        free(f.lineas[linea]);
        f.lineas[linea] = nueva;
    } else {
        linea = fin_seccion(&f, cabecera);
        while (linea > cabecera + 1 && f.lineas[linea - 1][0] == '\0')
            linea--;
        insertar(&f, linea, unir(clave, "=", valor, ""));
    }
    resultado = escribir(nombre_fichero, &f);
    liberar(&f);
    return resultado;
}

/* All NULL only flushes: nothing is cached, so there is nothing to do. */
int WritePrivateProfileStringA(char *seccion, char *clave, char *valor, char *nombre_fichero)
{
    int resultado = seccion == NULL || escribir_entrada(seccion, clave, valor, nombre_fichero);
    legibles_tras_la_llamada(seccion, clave, valor, nombre_fichero);
    return resultado;
}

int GetPrivateProfileStringA(char *seccion, char *clave, char *por_defecto,
                             char *buffer, int capacidad, char *nombre_fichero)
{
    Fichero f;
    int cabecera, linea, largo;
    const char *valor = por_defecto != NULL ? por_defecto : "";
    leer(nombre_fichero, &f);
    cabecera = seccion != NULL ? buscar_seccion(&f, seccion) : -1;
    if (cabecera >= 0 && clave != NULL && (linea = buscar_clave(&f, cabecera, clave)) >= 0)
        valor = recortar(strchr(f.lineas[linea], '=') + 1);
    largo = (int)strlen(valor);
    if (largo > capacidad - 1)
        largo = capacidad > 0 ? capacidad - 1 : 0;
    largo = inicio_del_caracter(valor, largo);
    if (capacidad > 0) {
        memcpy(buffer, valor, (size_t)largo);
        buffer[largo] = '\0';
    }
    largo = caracteres(valor, largo);
    liberar(&f);
    legibles_tras_la_llamada(seccion, clave, por_defecto, nombre_fichero);
    return largo;
}

int GetPrivateProfileSectionA(char *seccion, char *buffer, int capacidad, char *nombre_fichero)
{
    Fichero f;
    int cabecera, fin, i, total = 0, largo;
    char **entradas;
    leer(nombre_fichero, &f);
    entradas = malloc((f.total + 1) * sizeof(char *));
    cabecera = buscar_seccion(&f, seccion);
    fin = cabecera >= 0 ? fin_seccion(&f, cabecera) : 0;
    for (i = cabecera + 1; cabecera >= 0 && i < fin; i++)
        if (f.lineas[i][0] != '\0' && f.lineas[i][0] != ';')
            entradas[total++] = f.lineas[i];
    largo = copiar_lista(entradas, total, buffer, capacidad);
    free(entradas);
    liberar(&f);
    legibles_tras_la_llamada(seccion, nombre_fichero, NULL, NULL);
    return largo;
}

int GetPrivateProfileSectionNamesA(char *buffer, int capacidad, char *nombre_fichero)
{
    Fichero f;
    int i, total = 0, largo;
    const char *inicio;
    char **entradas;
    leer(nombre_fichero, &f);
    entradas = malloc((f.total + 1) * sizeof(char *));
    for (i = 0; i < f.total; i++)
        if (es_seccion(f.lineas[i])) {
            largo = nombre_de(f.lineas[i], ']', &inicio);
            entradas[total++] = strndup(inicio, (size_t)largo);
        }
    largo = copiar_lista(entradas, total, buffer, capacidad);
    for (i = 0; i < total; i++)
        free(entradas[i]);
    free(entradas);
    liberar(&f);
    legible_tras_la_llamada(nombre_fichero);
    return largo;
}
