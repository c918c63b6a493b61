# Stands in for the R functions of the R platform that the data-handling scripts call (vrp.R*),
# plus the helpers RUtils (stubs/VRPCore/RUtils.vb) uses to run a script on an R environment and to
# read data frames. Loaded into an attached environment "vrp", so it is never saved with the state.

# One call from RUtils: a = state file ("-": none), script file, answer file, mode ("run" saves
# the state; "value" writes the lines of the last value). The answer starts "OK" or "ERROR".
vrp.session <- function(a) {
  state <- a[1]; out <- a[3]; mode <- a[4]
  if (state != "-" && file.exists(state)) load(state, envir = globalenv())
  res <- tryCatch({
    v <- NULL
    for (e in parse(a[2], encoding = "UTF-8")) v <- eval(e, globalenv())
    list(ok = TRUE, value = v)
  }, error = function(e) list(ok = FALSE, msg = conditionMessage(e)))
  con <- file(out, "w", encoding = "UTF-8")
  if (!res$ok) {
    writeLines(c("ERROR", res$msg), con); close(con); quit(status = 1)
  }
  writeLines("OK", con)
  if (mode == "value") writeLines(as.character(unlist(res$value)), con)
  close(con)
  if (mode == "run" && state != "-")
    save(list = ls(globalenv(), all.names = TRUE), file = state, envir = globalenv())
  invisible()
}

vrp.exists <- function(rid, name) {
  obj <- paste0("vrp", rid)
  exists(obj, envir = globalenv()) &&
    (name == "" || is.data.frame(get(obj, envir = globalenv())[[name]]))
}

# The next free id of an object vrp<id> in the environment.
vrp.nextID <- function() {
  ids <- as.integer(sub("^vrp", "", ls(globalenv(), pattern = "^vrp[0-9]+$")))
  max(c(0L, ids)) + 1L
}

# Per R-data input: its named data frame, or every data frame of its object, as "id<TAB>name".
vrp.frames <- function(ids, names) {
  unlist(mapply(function(id, name) {
    obj <- get(paste0("vrp", id), envir = globalenv())
    if (name != "") {
      if (!is.data.frame(obj[[name]])) stop("no data frame ", name, " in vrp", id)
      return(paste0(id, "\t", name))
    }
    frames <- names(obj)[vapply(obj, is.data.frame, TRUE)]
    if (length(frames) == 0) stop("no data frame in vrp", id)
    paste0(id, "\t", frames)
  }, ids, names, SIMPLIFY = FALSE))
}

# Column type codes as the host's: 2 integer, 3 real, 1 anything else.
vrp.dfInfo <- function(df) {
  types <- vapply(df, function(x) if (is.integer(x)) 2L else if (is.double(x)) 3L else 1L, 1L)
  c(nrow(df), ncol(df), names(df), types)
}

# Distinct values of column j in order of appearance (at most max), then their counts.
vrp.colStrings <- function(df, j, max) {
  x <- as.character(df[[j]])
  x[is.na(x)] <- ""
  u <- head(unique(x), max)
  c(u, tabulate(match(x, u), length(u)))
}

# min, mean, max; full: min, 1Q, median, 3Q, max, mean.
vrp.range <- function(df, j, full) {
  x <- as.numeric(df[[j]])
  x <- x[!is.na(x)]
  if (length(x) == 0) return(rep(NA, if (full) 6 else 3))
  q <- quantile(x, names = FALSE)
  if (full) c(q, mean(x)) else c(q[1], mean(x), q[5])
}

# Row selection: the rows where condition is TRUE (NA counts as not selected).
vrp.RRowSelection <- function(input, condition) {
  res <- input[which(rep_len(condition, nrow(input))), , drop = FALSE]
  rownames(res) <- NULL
  res
}

# Column selection: the named columns in the order given.
vrp.RColSelection <- function(input, ...) {
  input[, c(...), drop = FALSE]
}

# Column addition: the new columns (a one-row acol is repeated on every row); a new column with
# the name of an existing one replaces it.
vrp.RColAddition <- function(input, acol) {
  for (n in names(acol)) input[[n]] <- rep_len(acol[[n]], nrow(input))
  input
}

# Aggregation per key (no key: over all rows). way "count": rows per key. way "summary": for
# each column named in sumInfo (list of statistic = columns) the statistics count, sum, mean,
# var (population), min, max, sqSum (sum of squares), prod, named <column>.<statistic>.
# With a weight column w, method "record" turns every value x into x * w first; "statistics"
# weights each record by w (count = sum w, mean = sum wx / sum w, var = sum w(x-mean)^2 / sum w,
# sqSum = sum w x^2, prod = prod x^w; min and max of x).
vrp.RAggregate <- function(input, key, way, sumInfo, weight, method) {
  n <- nrow(input)
  if (length(key)) {
    ord <- do.call(order, unname(as.list(input[key])))
    g <- do.call(paste, c(unname(lapply(input[key], as.character)), sep = "\r"))
    g <- factor(g, levels = unique(g[ord]))
    out <- input[ord[!duplicated(g[ord])], key, drop = FALSE]
  } else {
    g <- factor(rep(1L, n), levels = 1L)
    out <- data.frame(row.names = 1L)
  }
  idx <- split(seq_len(n), g)
  if (way == "count") {
    out$count <- lengths(idx)
    rownames(out) <- NULL
    return(out)
  }
  w <- if (length(weight)) as.numeric(input[[weight]]) else NULL
  byWeight <- !is.null(w) && identical(method, "statistics")
  stat <- function(x, wt, s) {
    ok <- !is.na(x) & (if (is.null(wt)) TRUE else !is.na(wt))
    x <- x[ok]
    wt <- if (is.null(wt)) rep(1, length(x)) else wt[ok]
    if (!byWeight) { x <- x * wt; wt <- rep(1, length(x)) }
    cnt <- sum(wt); m <- sum(wt * x) / cnt
    switch(s,
      count = cnt, sum = sum(wt * x), mean = m, var = sum(wt * (x - m)^2) / cnt,
      min = if (length(x)) min(x) else NA, max = if (length(x)) max(x) else NA,
      sqSum = sum(wt * x^2), prod = prod(x^wt), stop("unknown statistic ", s))
  }
  for (col in unique(unlist(sumInfo))) {
    x <- as.numeric(input[[col]])
    for (s in names(sumInfo)) {
      if (col %in% sumInfo[[s]])
        out[[paste(col, s, sep = ".")]] <- vapply(idx, function(i) stat(x[i], w[i], s), 0, USE.NAMES = FALSE)
    }
  }
  rownames(out) <- NULL
  out
}

vrp.asTime <- function(col, cformat) {
  as.POSIXlt(strptime(as.character(col), cformat, tz = "UTC"))
}

# Date decomposition of col (read with cformat) into the items asked for: Year, Month, Day, Hour,
# Min, Sec, AMPM, YWeek (week of the year, weeks from Sunday, the week of 1 January is 1), MWeek
# (the same within the month), YDay (day of the year), WDay (wformat: labels Sunday..Saturday,
# then the label of an unreadable date; NULL: 0..6), EndMonth (last day of the month),
# BeginNextMonth (first day of the next month).
vrp.RDateProcInfo <- function(col, cformat, items, wformat) {
  t <- vrp.asTime(col, cformat)
  y <- t$year + 1900; m <- t$mon + 1
  first <- as.Date(ISOdate(y, m, 1))
  nextFirst <- as.Date(ISOdate(y + (m == 12), m %% 12 + 1, 1))
  jan1 <- as.POSIXlt(as.Date(ISOdate(y, 1, 1)))$wday
  wd <- if (is.null(wformat)) ifelse(is.na(t$wday), -1L, t$wday)
        else ifelse(is.na(t$wday), wformat[8], wformat[t$wday + 1])
  all <- list(Year = y, Month = m, Day = t$mday, Hour = t$hour, Min = t$min, Sec = floor(t$sec),
              AMPM = ifelse(t$hour < 12, "AM", "PM"),
              YWeek = (t$yday + jan1) %/% 7 + 1, MWeek = (t$mday - 1 + as.POSIXlt(first)$wday) %/% 7 + 1,
              YDay = t$yday + 1, WDay = wd, EndMonth = nextFirst - 1, BeginNextMonth = nextFirst)
  as.data.frame(all[items], stringsAsFactors = FALSE)
}

# Period from start to end (the script swaps them for "end to start"). NumYears/NumMonths/
# NumWeeks/NumDays/NumHours/NumMins/NumSecs count the calendar boundaries crossed (weeks start on
# Sunday); FNumYears/FNumMonths/FNumWeeks count completed years, months and weeks.
vrp.RDateProcPeriod <- function(start, end, sformat, eformat, items) {
  s <- vrp.asTime(start, sformat); e <- vrp.asTime(end, eformat)
  ss <- as.numeric(as.POSIXct(s)); es <- as.numeric(as.POSIXct(e))
  months <- (e$year - s$year) * 12 + (e$mon - s$mon)
  within <- function(t) ((t$mday * 24 + t$hour) * 60 + t$min) * 60 + t$sec
  fmonths <- months - (months > 0 & within(e) < within(s)) + (months < 0 & within(e) > within(s))
  # day numbers counted from a Sunday (1970-01-04)
  sday <- floor(ss / 86400) + 3; eday <- floor(es / 86400) + 3
  unit <- function(u) floor(es / u) - floor(ss / u)
  all <- list(NumYears = e$year - s$year, NumMonths = months,
              NumWeeks = eday %/% 7 - sday %/% 7, NumDays = unit(86400),
              NumHours = unit(3600), NumMins = unit(60), NumSecs = unit(1),
              FNumYears = trunc(fmonths / 12), FNumMonths = fmonths,
              FNumWeeks = trunc((es - ss) / (7 * 86400)))
  as.data.frame(all[items])
}

# col (read with cformat) moved by offset (a number or a column) in each unit asked for: Years,
# Months (a day past the end of the target month becomes its last day), Weeks, Days, Hours,
# Mins, Secs. Dates are written "%Y-%m-%d", with the time when cformat or the unit has one.
vrp.RDateProcOffset <- function(col, cformat, offset, items) {
  t <- vrp.asTime(col, cformat)
  k <- as.numeric(offset)
  withTime <- grepl("%H|%M|%S|%T", cformat)
  fmt <- function(x, time) format(x, if (time) "%Y-%m-%d %H:%M:%S" else "%Y-%m-%d", tz = "UTC")
  addMonths <- function(n) {
    mon <- t$year * 12 + t$mon + n
    y <- mon %/% 12 + 1900; m <- mon %% 12 + 1
    last <- as.POSIXlt(as.Date(ISOdate(y + (m == 12), m %% 12 + 1, 1)) - 1)$mday
    ISOdatetime(y, m, pmin(t$mday, last), t$hour, t$min, t$sec, tz = "UTC")
  }
  base <- as.POSIXct(t)
  all <- list(Years = function() fmt(addMonths(12 * k), withTime),
              Months = function() fmt(addMonths(k), withTime),
              Weeks = function() fmt(base + k * 7 * 86400, withTime),
              Days = function() fmt(base + k * 86400, withTime),
              Hours = function() fmt(base + k * 3600, TRUE),
              Mins = function() fmt(base + k * 60, TRUE),
              Secs = function() fmt(base + k, TRUE))
  as.data.frame(lapply(all[items], function(f) f()), stringsAsFactors = FALSE)
}
